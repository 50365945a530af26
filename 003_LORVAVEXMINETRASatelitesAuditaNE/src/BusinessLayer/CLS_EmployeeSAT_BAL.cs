/*
 * Sets up the employee payroll report, the subset that reads from it and the buttons that open it,
 * and forwards dashboard and import calls to Facturak business and data classes.
 * GetOrCreateDefaultSubsetNominaXTrabajador creates the subset on first use, along with its source
 * report through GetOrCreateReportNominaXTrabajador; the button methods then attach buttons to a
 * subset or integrador by Id. Before adding a button, each button method searches for one with the
 * same configuration Id, program, section and prompt. It then writes the icon to a temporary PNG
 * through GetResourceIcon_Path and saves the button only when that file exists.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using System.IO;
using System.Xml.Serialization;
using System.Data;
using System.Windows.Forms;
using System.Security.Cryptography;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;

using CE = LORVAVEX.MINETRA.CoreFoundation;
using EO = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using BAL = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using FBAL = LORVAVEX.MINETRA.Satelites.Facturak.Business;
using FDAL = LORVAVEX.MINETRA.Satelites.Facturak.Data;
using FEO = LORVAVEX.MINETRA.Satelites.Facturak.Entity;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public class CLS_EmployeeSAT_BAL : LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_EmployeeBAL
    {

        #region EmployeeSAT GetOrCreate REPORTS, SUBSETS, BUTTONS


        public Int32 GetOrCreateReportNominaXTrabajador(string rfc = "")
        {
            Int32 reportId = 0;

            EO.CLS_ReportInfo mReportInfo;
            BAL.CLS_ReportBAL _ReportBAL = new BAL.CLS_ReportBAL();

            string baseName = "GetNominaXTrabajador";
            mReportInfo = _ReportBAL.GetReport(baseName);
            if (mReportInfo == null || mReportInfo.Id <= 0)
            {
                mReportInfo = new EO.CLS_ReportInfo();
            }

            CLS_Trabajadores_DAL dal = new CLS_Trabajadores_DAL();

            mReportInfo.Name = "GetNominaXTrabajador";
            mReportInfo.Description = "Reporte que obtiene la nómina del trabajador.";
            mReportInfo.ReportType = global::LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.NoConsolidado;
            mReportInfo.SQLStatement = dal.GetConsultaReporteNominaXTrabajador();

            List<EO.CLS_ReportQuestionInfo> mQuestions = new List<EO.CLS_ReportQuestionInfo>();

            EO.CLS_ReportQuestionInfo mItem = new EO.CLS_ReportQuestionInfo();// FILTRO
            // A null or empty rfc, including the default argument, leaves DefaultValue unset.
            if(!string.IsNullOrEmpty(rfc)) mItem.DefaultValue = rfc;
            
            mItem.FilterName = "@RFC";
            mItem.FilterPrompt = "RFC";
            mItem.FieldType = "TEXTO";            
            mItem.CompareOperator = "="; //CompareOperators
            mItem.Obligatorio = true;
            mQuestions.Add(mItem);     

            // The report is written only when its ActualizarPorChk flag is set.
            if (mReportInfo.ActualizarPorChk)
            {
                reportId = _ReportBAL.Save(mReportInfo, mQuestions);
            }

            if (mReportInfo.Id > 0)
            {
                reportId = mReportInfo.Id;
            }

            return reportId;
        }

        /// <summary>
        /// Adds up to two buttons to the subset. The first is an option button for the default
        /// print format with Order 1; the second is an action button running AuditaNET.exe to show
        /// employee XML with Order 2. Returns true in every case, even for a non-positive subsetId
        /// or when no button is saved.
        /// </summary>
        public bool AddButtonNominaToSubset(Int32 subsetId)
        {
            string iconPath = "";
            Int32 icon_image_id = 0;

            CLS_ReciboSAT_BAL _CLS_ReciboSAT_BAL = new CLS_ReciboSAT_BAL();

            // This call runs before the subsetId check, so the default print format is fetched or
            // created even when subsetId is not positive.
            Int32 newOptionId = _CLS_ReciboSAT_BAL.GetOrCreateDefaultFormatPrint();

            if (subsetId > 0)
            {
                CE.eBook.BusinessLayer.InternalBooks.CLS_Button _ButtonBAL = new CE.eBook.BusinessLayer.InternalBooks.CLS_Button();

                CLS_ButtonInfo _ButtonInfo = new CLS_ButtonInfo();

                _ButtonInfo.IdConfiguracion = subsetId;

                _ButtonInfo.ProgramName = "Minetra";
                _ButtonInfo.ProgramSectionName = "Subconjunto";
                _ButtonInfo.Prompt = "Visualizar Nómina";
                // The four fields set so far form the search key; any match means the button
                // already exists and is left unchanged.
                List<CLS_ButtonInfo> mActions = _ButtonBAL.FindBy(_ButtonInfo);
                if (mActions == null || mActions.Count <= 0)
                {
                    //REPORTE
                    _ButtonInfo.IdConfiguracion = subsetId;

                    _ButtonInfo.ProgramName = "Minetra";
                    _ButtonInfo.ProgramSectionName = "Subconjunto";
                    _ButtonInfo.Prompt = "Visualizar Nómina";
                    _ButtonInfo.MinetraOptionType = CE.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Option;
                    _ButtonInfo.Description = "Mediante esta opción usted podrá visualizar la nómina del trabajador.";
                    _ButtonInfo.ExeFullPath = "";
                    _ButtonInfo.ExeParameters = "";
                    _ButtonInfo.OptionTypeId = newOptionId.ToString();
                    _ButtonInfo.Order = 1;
                    _ButtonInfo.ProcessType = CLS_ButtonInfo.eType.Option;
                    _ButtonInfo.MinetraParameters = "FILTER_RESP01=&NUM_DOC";
                    iconPath = GetResourceIcon_Path("BtnVerRPT");
                    // Both the save and the icon upload depend on the icon file existing. Save's
                    // return value is used as the Id for the upload, tagged with the current
                    // user's initials.
                    if (!string.IsNullOrEmpty(iconPath) && System.IO.File.Exists(iconPath))
                    {
                        _ButtonInfo.IconPath = iconPath;
                        icon_image_id = _ButtonBAL.Save(_ButtonInfo);
                        _ButtonBAL.UploadIconImageFile(icon_image_id, iconPath, LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales);
                    }
                }

                //XML
                _ButtonInfo = new CLS_ButtonInfo();
                _ButtonInfo.IdConfiguracion = subsetId;

                _ButtonInfo.ProgramName = "Minetra";
                _ButtonInfo.ProgramSectionName = "Subconjunto";
                _ButtonInfo.Prompt = "Visualizar XML Empleado";
                // The search uses a new object, so only the XML button's key fields are matched
                // and none of the first button's option settings.
                mActions = _ButtonBAL.FindBy(_ButtonInfo);
                if (mActions == null || mActions.Count <= 0)
                {
                    _ButtonInfo.ProcessType = CLS_ButtonInfo.eType.Action;
                    _ButtonInfo.MinetraOptionType = CE.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.None;
                    _ButtonInfo.Description = "Mediante esta opción usted podrá visualizar los XML de sus Empleados.";
                    _ButtonInfo.ExeFullPath = "AuditaNET.exe";
                    _ButtonInfo.ExeParameters = "&USR &PASS VERXMLPAGOS &NUM_DOC";
                    _ButtonInfo.Order = 2;
                    iconPath = GetResourceIcon_Path("BtnVerXML");
                    if (!string.IsNullOrEmpty(iconPath) && System.IO.File.Exists(iconPath))
                    {
                        _ButtonInfo.IconPath = iconPath;
                        icon_image_id = _ButtonBAL.Save(_ButtonInfo);
                        _ButtonBAL.UploadIconImageFile(icon_image_id, iconPath, LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales);
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Adds one action button to the integrador's main section, running AuditaNET.exe with the
        /// ANBG parameter string, unless a button with the same key already exists. Returns true in
        /// every case.
        /// </summary>
        public bool AddButtonEmployeeToIntegrador(Int32 IntegradorId)
        {
            string iconPath = "";
            Int32 icon_image_id = 0;

            if (IntegradorId > 0)
            {
                CE.eBook.BusinessLayer.InternalBooks.CLS_Button _ButtonBAL = new CE.eBook.BusinessLayer.InternalBooks.CLS_Button();

                CLS_ButtonInfo _ButtonInfo = new CLS_ButtonInfo();

                _ButtonInfo.IdConfiguracion = IntegradorId;

                _ButtonInfo.ProgramName = "Integrador";
                _ButtonInfo.ProgramSectionName = "IntegradorPrincipal";
                _ButtonInfo.Prompt = "Comprobantes Por Trabajador";
                List<CLS_ButtonInfo> mActions = _ButtonBAL.FindBy(_ButtonInfo);
                if (mActions == null || mActions.Count <= 0)
                {
                    //REPORTE
                    _ButtonInfo.IdConfiguracion = IntegradorId;

                    _ButtonInfo.ProgramName = "Integrador";
                    _ButtonInfo.ProgramSectionName = "IntegradorPrincipal";
                    _ButtonInfo.Prompt = "Comprobantes Por Trabajador";
                    _ButtonInfo.ProcessType = CLS_ButtonInfo.eType.Action;
                    _ButtonInfo.Description = "Mediante esta opción usted podrá visualizar los comprobantes de nómina del trabajador.";
                    _ButtonInfo.ExeFullPath = "AuditaNET.exe";
                    _ButtonInfo.ExeParameters = "&USR &PASS ANBG &RFC";
                    _ButtonInfo.Order = 1;
                    iconPath = GetResourceIcon_Path("BtnVerRPT");
                    if (!string.IsNullOrEmpty(iconPath) && System.IO.File.Exists(iconPath))
                    {
                        _ButtonInfo.IconPath = iconPath;
                        icon_image_id = _ButtonBAL.Save(_ButtonInfo);
                        _ButtonBAL.UploadIconImageFile(icon_image_id, iconPath, LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales);
                    }
                }
            }


            return true;
        }

        /// <summary>
        /// Writes the embedded icon for btn as a PNG named btn_&lt;yyyyMMddHHmmss&gt;.PNG in a
        /// CXCTmp folder beside the executable, creating the folder if needed, and returns the
        /// path. Two calls for the same button within one second use the same file name. An
        /// unrecognised btn writes nothing but still returns the path, so the callers' File.Exists
        /// check fails and no button is saved.
        /// </summary>
        private string GetResourceIcon_Path(string btn)
        {
            try
            {
                string filePath = System.IO.Path.Combine(Application.StartupPath, "CXCTmp");
                string fileName = string.Format("{0}_{1}.PNG", btn, DateTime.Now.ToString("yyyyMMddHHmmss"));
                string strFilePath = System.IO.Path.Combine(filePath, fileName);

                if (!System.IO.Directory.Exists(filePath))
                {
                    System.IO.Directory.CreateDirectory(filePath);
                }

                switch (btn)
                {
                    case "BtnVerRPT":
                        // The using block disposes the image once it has been written to disk.
                        using (var img = Properties.Resources.Reports_icon) img.Save(strFilePath);
                        break;

                    case "BtnVerXML":
                        using (var img = Properties.Resources.XML_Data_2) img.Save(strFilePath);
                        break;
                }

                return strFilePath;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Returns the GetNominasXTrabajador subset, creating it only when the lookup returns null.
        /// A new subset is read-only (no new, edit or delete), shows only the Excel button, and is
        /// sourced from the payroll report built with no default RFC. An existing subset is
        /// returned as found, without refreshing its settings.
        /// </summary>
        public LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo GetOrCreateDefaultSubsetNominaXTrabajador()
        {
            CE.eBook.BusinessLayer.InternalBooks.CLS_SubSet _SubSetBAL = new BAL.InternalBooks.CLS_SubSet();

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo mInfo = _SubSetBAL.GetSubSetConfiguration("GetNominasXTrabajador");
            if (mInfo == null)
            {
                mInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo();
                mInfo.AllowDelete = false;
                mInfo.AllowEdit = false;
                mInfo.AllowNew = false;
                mInfo.Code = "GetNominasXTrabajador";
                mInfo.Title = "Nómina";
                mInfo.SourceType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Reporte;
                mInfo.SourceId = GetOrCreateReportNominaXTrabajador();
                mInfo.DisplayEmailButton = false;
                mInfo.DisplayExcelButton = true;
                mInfo.DisplayPreviewButton = false;

                // Save's returned Id is stored on the object that is returned.
                mInfo.Id = _SubSetBAL.Save(mInfo);
            }

            return mInfo;
        }


        /// <summary>
        /// Works like the first half of AddButtonNominaToSubset: it adds only the option button,
        /// and that button passes FILTER_RESP01=&amp;ID instead of &amp;NUM_DOC. Returns true in
        /// every case.
        /// </summary>
        public bool addButontoSubset(Int32 subsetId)
        {
            string iconPath = "";
            Int32 icon_image_id = 0;

            CLS_ReciboSAT_BAL _CLS_ReciboSAT_BAL = new CLS_ReciboSAT_BAL();

            Int32 newOptionId = _CLS_ReciboSAT_BAL.GetOrCreateDefaultFormatPrint();

            if (subsetId > 0)
            {
                CE.eBook.BusinessLayer.InternalBooks.CLS_Button _ButtonBAL = new CE.eBook.BusinessLayer.InternalBooks.CLS_Button();

                CLS_ButtonInfo _ButtonInfo = new CLS_ButtonInfo();

                _ButtonInfo.IdConfiguracion = subsetId;

                _ButtonInfo.ProgramName = "Minetra";
                _ButtonInfo.ProgramSectionName = "Subconjunto";
                _ButtonInfo.Prompt = "Visualizar Nómina";
                List<CLS_ButtonInfo> mActions = _ButtonBAL.FindBy(_ButtonInfo);
                if (mActions == null || mActions.Count <= 0)
                {
                    //REPORTE
                    _ButtonInfo.IdConfiguracion = subsetId;

                    _ButtonInfo.ProgramName = "Minetra";
                    _ButtonInfo.ProgramSectionName = "Subconjunto";
                    _ButtonInfo.Prompt = "Visualizar Nómina";
                    _ButtonInfo.MinetraOptionType = CE.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Option;
                    _ButtonInfo.Description = "Mediante esta opción usted podrá visualizar la nómina del trabajador.";
                    _ButtonInfo.ExeFullPath = "";
                    _ButtonInfo.ExeParameters = "";
                    _ButtonInfo.OptionTypeId = newOptionId.ToString();
                    _ButtonInfo.Order = 1;
                    _ButtonInfo.ProcessType = CLS_ButtonInfo.eType.Option;
                    _ButtonInfo.MinetraParameters = "FILTER_RESP01=&ID";
                    iconPath = GetResourceIcon_Path("BtnVerRPT");
                    if (!string.IsNullOrEmpty(iconPath) && System.IO.File.Exists(iconPath))
                    {
                        _ButtonInfo.IconPath = iconPath;
                        icon_image_id = _ButtonBAL.Save(_ButtonInfo);
                        _ButtonBAL.UploadIconImageFile(icon_image_id, iconPath, LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales);
                    }
                }
            }

            return true;
        }


        #endregion EmployeeSAT GetOrCreate REPORTS, SUBSETS, BUTTONS

        #region DASHBOARD 

        /// <summary>
        /// GetEmployees and GetEmployeesAll both call GetEmployeedAll on a new CLS_ComprobanteBAL,
        /// so they return the same data.
        /// </summary>
        public DataTable GetEmployees()
        {
            var _EmployeeSAT_DAL = new LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL();
            return _EmployeeSAT_DAL.GetEmployeedAll();
        }

        public DataTable GetEmployeesAll()
        {
            var _EmployeeSAT_DAL = new LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL();
            return _EmployeeSAT_DAL.GetEmployeedAll();
        }
        public DataTable GetCountEmployees()
        {
            var _EmployeeSAT_DAL = new LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL();
            return _EmployeeSAT_DAL.GetCountEmployees();
        }

        public DataTable GetCatalogos()
        {
            var _EmployeeSAT_DAL = new LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL();
            return _EmployeeSAT_DAL.GetCatalogos();
        }
        /// <summary>
        /// Registros is passed through unchanged to the comprobante layer.
        /// </summary>
        public DataTable GetTopEmployeesAll(Int32 Registros)
        {
            var _EmployeeSAT_DAL = new LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL();
            return _EmployeeSAT_DAL.GetTopEmployeesAll(Registros);
        }

        /// <summary>
        /// Returns 0 in every case; any exception from the comprobante layer propagates to the
        /// caller.
        /// </summary>
        public Int32 MarcaEmployeeZalbeno(string CveTrabajador)
        {
            var _EmployeeSAT_DAL = new LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL();
            _EmployeeSAT_DAL.MarcaEmployeeZalbeno(CveTrabajador);
            return 0;
        }
        /// <summary>
        /// Each of the three Importa methods passes the row to the matching CLS_ExportarZalbeno_DAL
        /// method and returns 0. Failures surface only as exceptions.
        /// </summary>
        public Int32 ImportaClaveEmpresa(DataRow row)
        {
            var _EmployeeSAT_DAL = new FDAL.CLS_ExportarZalbeno_DAL();
            _EmployeeSAT_DAL.ImportaClaveEmpresa(row);
            return 0;
        }
        public Int32 ImportaClaveSucursal(DataRow row)
        {
            var _EmployeeSAT_DAL = new FDAL.CLS_ExportarZalbeno_DAL();
            _EmployeeSAT_DAL.ImportaClaveSucursal(row);
            return 0;
        }
        public Int32 ImportaClaveDeptoPuesto(DataRow row)
        {
            var _EmployeeSAT_DAL = new FDAL.CLS_ExportarZalbeno_DAL();
            _EmployeeSAT_DAL.ImportaClaveDeptoPuesto(row);
            return 0;
        }
        #endregion DASHBOARD

        /// <summary>
        /// The three flags are forwarded unchanged to CLS_Trabajadores_DAL.GetRFCsFromBooks, which
        /// decides which books are read.
        /// </summary>
        public DataTable GetRFCsFromBooks(bool GetClients, bool GetSuppliers,bool GetEmployees)
        {
            var _EmployeeSAT_DAL = new CLS_Trabajadores_DAL();
            return _EmployeeSAT_DAL.GetRFCsFromBooks( GetClients,  GetSuppliers,  GetEmployees);
        }
    }
}
