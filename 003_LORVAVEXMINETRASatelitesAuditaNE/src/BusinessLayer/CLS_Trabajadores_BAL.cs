/*
 * Sets up the default screens for browsing workers by getting or creating, through fixed codes and
 * names, an integrator, the subsets it shows, the custom-SQL reports those subsets read from and
 * buttons that open payroll views. GetOrCreateDefaultIntegrador drives the main chain: it needs
 * the book eTrabajador to exist, saves the integrator, gets or creates the workers subset (which
 * in turn gets or creates its report) and links the two. The button methods are separate entry
 * points that take an integrator or subset id. Each looks up an existing button by its key fields,
 * writes the report icon to a temporary file and saves a new button only when none matches.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using System.IO;
using static LORVAVEX.EVRERA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// B.A.L Operaciones en la base de datos relacionadas con la gestión y consulta de Trabajadores
    /// </summary>
    public class CLS_Trabajadores_BAL

    {
        /// <summary>
        /// Name of the book the default integrator is attached to; if no book with this name
        /// exists, GetOrCreateDefaultIntegrador creates nothing.
        /// </summary>
        public const String BookName = "eTrabajador";
        /// <summary>
        /// Clave used both to look up and to save the default integrator, so a second call finds
        /// the one saved by the first.
        /// </summary>
        public const String m_DefaultIntegradorCode = "eIntegradorTrabajadores";

        //
        // INTEGRADOR TRABAJADOR
        //
        public bool addButontoSubset(int subsetId)
        {
            string iconpath = "";
            int btnid = 0;
            CLS_ReciboSAT_BAL reciboSat = new CLS_ReciboSAT_BAL();
            // Runs before the subsetId check, so the default print format is got or created even
            // when no button is added; its id becomes the button's OptionTypeId.
            int optionType = reciboSat.GetOrCreateDefaultFormatPrint();
            if (subsetId > 0)
            {
                CLS_Button BTNDAL = new CLS_Button();
                CLS_ButtonInfo dataInfo = new CLS_ButtonInfo()
                {
                    IdConfiguracion = subsetId,
                    ProgramName = "Minetra",
                    ProgramSectionName = "Subconjunto",
                    Prompt = "Visualizar Nómina"
                };

                // Searches by configuration id, program name, section name and prompt, so a button
                // already saved for this subset with the same prompt prevents a duplicate.
                List<CLS_ButtonInfo> dt = BTNDAL.FindBy(dataInfo);

                if (dt == null || dt.Count <= 0)
                {
                    dataInfo.IdConfiguracion = subsetId;
                    dataInfo.ProgramName = "Minetra";
                    dataInfo.ProgramSectionName = "Subconjunto";
                    dataInfo.Prompt = "Visualizar Nómina";
                    // The button is an OPCION of type Minetra, and MinetraParameters is stored as
                    // the literal text FILTER_RESP01=&ID.
                    dataInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.OPCION;
                    dataInfo.Description = "Mediante esta opción usted podrá visualizar la nómina del trabajador.";
                    dataInfo.ExeFullPath = "";
                    dataInfo.ExeParameters = "";
                    dataInfo.OptionTypeId = optionType.ToString();
                    dataInfo.Order = 1;
                    dataInfo.ProcessType = CLS_ButtonInfo.eType.Minetra;
                    dataInfo.MinetraParameters = "FILTER_RESP01=&ID";

                    iconpath = GetResourceIcon_Path("BtnVerRPT");
                    // The button and its icon are saved only when the icon file was written;
                    // otherwise the method still returns true with nothing saved.
                    if (!string.IsNullOrEmpty(iconpath) && File.Exists(iconpath))
                    {
                        dataInfo.IconPath = iconpath;
                        btnid = BTNDAL.Save(dataInfo);
                        // Save returns the new button id that the icon upload needs, so the upload
                        // must follow the save; the current user's initials are recorded with the
                        // upload.
                        BTNDAL.UploadIconImageFile(btnid, iconpath, LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales);
                    }
                }
            }

            // Returns true on every path, including subsetId <= 0 and an already existing button,
            // so the result does not tell whether anything was created.
            return true;
        }

        /// <summary>
        /// Same get-or-create pattern as addButontoSubset, keyed on the integrator id with program
        /// Integrador, section IntegradorPrincipal and prompt Comprobantes Por Trabajador; it
        /// always returns true.
        /// </summary>
        public bool addTrabajadorButon2Integrador(int IntegradorId)
        {
            string iconpath = "";
            int btnid = 0;
            if (IntegradorId > 0)
            {
                CLS_Button BTNDAL = new CLS_Button();
                CLS_ButtonInfo dataInfo = new CLS_ButtonInfo()
                {
                    IdConfiguracion = IntegradorId,
                    ProgramName = "Integrador",
                    ProgramSectionName = "IntegradorPrincipal",
                    Prompt = "Comprobantes Por Trabajador"
                };

                List<CLS_ButtonInfo> dt = BTNDAL.FindBy(dataInfo);

                if (dt == null || dt.Count <= 0)
                {
                    dataInfo.IdConfiguracion = IntegradorId;
                    dataInfo.ProgramName = "Integrador";
                    dataInfo.ProgramSectionName = "IntegradorPrincipal";
                    dataInfo.Prompt = "Comprobantes Por Trabajador";
                    // A SATELITE button launches AuditaNET.exe, and ExeParameters is stored as the
                    // literal text &USR &PASS ANBG &RFC. Unlike the subset button, this button has
                    // no option type.
                    dataInfo.ProcessType = CLS_ButtonInfo.eType.SATELITE;
                    dataInfo.Description = "Mediante esta opción usted podrá visualizar los comprobantes de nómina del trabajador.";
                    dataInfo.ExeFullPath = "AuditaNET.exe";
                    dataInfo.ExeParameters = "&USR &PASS ANBG &RFC";
                    dataInfo.Order = 1;

                    iconpath = GetResourceIcon_Path("BtnVerRPT");
                    if (!string.IsNullOrEmpty(iconpath) && File.Exists(iconpath))
                    {
                        dataInfo.IconPath = iconpath;
                        btnid = BTNDAL.Save(dataInfo);
                        BTNDAL.UploadIconImageFile(btnid, iconpath, gUsuario.Iniciales);
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// The btn argument only names the file; the image written is always the Reports_icon
        /// resource. It goes to a CXCTmp folder under the application startup path, named
        /// btn_yyyyMMddHHmmss.PNG, so calls made in different seconds write different files. Any
        /// error is rethrown to the caller.
        /// </summary>
        private string GetResourceIcon_Path(string btn)
        {
            try
            {
                string TMP_DIR = Path.Combine(Application.StartupPath, "CXCTmp");
                string imgName = String.Format("{0}_{1}.PNG", btn, DateTime.Now.ToString("yyyyMMddHHmmss"));
                string imgPath = Path.Combine(TMP_DIR, imgName);

                if (!System.IO.Directory.Exists(TMP_DIR))
                {
                    // Created on first use so that the Save below has a folder to write into.
                    System.IO.Directory.CreateDirectory(TMP_DIR);
                }
                // The resource image is disposed after it is saved, and only the file path is
                // returned.
                using (var img = Resources.Reports_icon)
                {
                    img.Save(imgPath);
                }

                return imgPath;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public CLS_IntegradorConfigInfo GetOrCreateDefaultIntegrador()
        {
            CLS_IntegradorConfigBAL bal = new CLS_IntegradorConfigBAL();
            // Looked up by the fixed code; an object whose Id is <= 0 is treated as not found and
            // is reused and filled in below.
            CLS_IntegradorConfigInfo dataInfo = bal.GetEntityObject(m_DefaultIntegradorCode);

            if (dataInfo != null && dataInfo.Id > 0)
            {
                //
                // Ya existe Integrador DEFAULT
                //
                return dataInfo;
            }
            else
            {
                //
                // No existe el Integrador DEFAULT
                //
                CLS_Book BOOK_BAL = new CLS_Book();
                // Without this book id nothing is created, and the method returns the looked-up
                // object as it is, which may be null or unsaved.
                int bookId = BOOK_BAL.GetId(BookName);
                if (bookId > 0)
                {
                    // CREA AGENDA
                    CLS_ScheduleConfigInfo schedulecofigInfo = new CLS_ScheduleConfigInfo();
                    
                    if (dataInfo == null) dataInfo = new CLS_IntegradorConfigInfo();
                    dataInfo.BookId = bookId;
                    dataInfo.Clave = m_DefaultIntegradorCode;
                    dataInfo.Descripcion = "Integrador default del sistema para ver los trabajadores.";
                    dataInfo.Nombre = "Integrador Trabajadores";
                    dataInfo.ScheduleId = schedulecofigInfo.Id;
                    dataInfo.UsarAgenda = true;
                    // The saved id is written back because the subset link below needs it.
                    dataInfo.Id = bal.Save(dataInfo);

                    //
                    // Creación de las SUBSETS
                    //
                    CLS_SubsetInfo SUBSET_TRABAJADORES = GetOrCreateDefaultSubsetTrabajadores();

                    //
                    // Integración de subsets.
                    //
                    CLS_SubConjuntosIntegradorBAL SUBCONJUNTO_BAL = new CLS_SubConjuntosIntegradorBAL();
                    // Links the new integrator to the workers subset by id and title. This link is
                    // made only when the integrator is created here, not when it already existed.
                    CLS_SubConjuntosIntegradorInfo PAQUETE = new CLS_SubConjuntosIntegradorInfo();
                    PAQUETE.IntegradorId = dataInfo.Id;
                    PAQUETE.SubconjuntoId = SUBSET_TRABAJADORES.Id;
                    PAQUETE.SubconjuntoName = SUBSET_TRABAJADORES.Title;
                    SUBCONJUNTO_BAL.Save(PAQUETE);
                }

                return dataInfo;
            }
        }

        /// <summary>
        /// Obtiene el SET para visualizar los trabajadores .
        /// </summary>
        /// <returns></returns>
        public CLS_SubsetInfo GetOrCreateDefaultSubsetTrabajadores()
        {
            CLS_SubSet SUBSET_BAL = new CLS_SubSet();
            // Looked up by the code eTRABAJADORES. An existing subset is returned unchanged; only
            // a missing one is built and saved.
            CLS_SubsetInfo dataInfo = SUBSET_BAL.GetSubSetConfiguration("eTRABAJADORES");
            if (dataInfo == null)
            {
                dataInfo = new CLS_SubsetInfo();
                dataInfo.AllowDelete = false;
                dataInfo.AllowEdit = false;
                dataInfo.AllowNew = false;
                dataInfo.Code = "eTRABAJADORES";
                dataInfo.Title = "Trabajadores";
                dataInfo.SourceType = CLS_SubsetInfo.eSubSetSourceType.Report;
                // The subset reads from a report, so its SourceId is the id of the GetAllEmployees
                // report; if that method returns 0, the subset is saved with SourceId 0.
                dataInfo.SourceId = getorCreateReportTrabajador();
                dataInfo.DisplayEmailButton = false;
                dataInfo.DisplayExcelButton = true;
                dataInfo.DisplayPreviewButton = false; //No debe de desplegar Vistas Previas para evitar confusión.
                // The id returned by Save is set on the returned object so that callers can link
                // to it.
                dataInfo.Id = SUBSET_BAL.Save(dataInfo);
            }

            return dataInfo;
        }

        /// <summary>
        /// Obtiene el SET para visualizar la nómina por trabajador.
        /// </summary>
        /// <returns></returns>
        public CLS_SubsetInfo GetOrCreateDefaultSubsetNominaXTrabajador()
        {
            CLS_SubSet SUBSET_BAL = new CLS_SubSet();
            // Same pattern for the payroll-per-worker subset, keyed on GetNominasXTrabajador.
            CLS_SubsetInfo dataInfo = SUBSET_BAL.GetSubSetConfiguration("GetNominasXTrabajador");
            if (dataInfo == null)
            {
                dataInfo = new CLS_SubsetInfo();
                dataInfo.AllowDelete = false;
                dataInfo.AllowEdit = false;
                dataInfo.AllowNew = false;
                dataInfo.Code = "GetNominasXTrabajador";
                dataInfo.Title = "Nómina";
                dataInfo.SourceType = CLS_SubsetInfo.eSubSetSourceType.Report;
                // Called without an RFC, so the report's RFC question gets no default value.
                dataInfo.SourceId = getorCreateReportNominaXTrabajador();
                dataInfo.DisplayEmailButton = false;
                dataInfo.DisplayExcelButton = true;
                dataInfo.DisplayPreviewButton = false; //No debe de desplegar Vistas Previas para evitar confusión.
                dataInfo.Id = SUBSET_BAL.Save(dataInfo);
            }

            return dataInfo;
        }

        /// <summary>
        /// Crea un reporte que debe apuntar a el \ (utilizado cuando se desea crear un reporte ser apuntado por el Subset)
        /// </summary>
        /// <returns></returns>
        public int getorCreateReportTrabajador()
        {
            int reportId = 0;

            CLS_ReportBAL BAL_REPORT = new CLS_ReportBAL();

            string reportName = "GetAllEmployees";
            // Looked up by name; a missing report, or one whose Id is <= 0, is replaced by a new
            // object.
            CLS_ReportInfo reportInfo = BAL_REPORT.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0) reportInfo = new CLS_ReportInfo();

            CLS_Trabajadores_DAL DAL_Trabajador = new CLS_Trabajadores_DAL();

            // Name, description, type and SQL are reset on each call, so an existing report takes
            // the data layer's current query when it is saved.
            reportInfo.Name = reportName;
            reportInfo.Description = "Reporte que obtiene a todos los trabajadores.";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.CUSTOMSQL;
            reportInfo.SQLStatement = DAL_Trabajador.GetConsultaReporteTrabajadores();

            // Saves only when ActualizarPorChk is true, and no parameter questions are passed.
            if (reportInfo.ActualizarPorChk)
                reportId = BAL_REPORT.Save(reportInfo, null);

            // An existing report keeps its own id even when it is not saved. A new report gets the
            // id returned by Save; if ActualizarPorChk is false on a new object, the method
            // returns 0.
            if (reportInfo.Id > 0) reportId = reportInfo.Id;

            return reportId;
        }

        /// <summary>
        /// Crea un reporte que obtiene la nómina del trabajador para apuntarlo desde el Subset.
        /// </summary>
        /// <returns></returns>
        /// <param name="rfc">Parámetro para filtro por RFC</param>
        public int getorCreateReportNominaXTrabajador(string rfc = "")
        {
            int reportId = 0;

            CLS_ReportBAL BAL_REPORT = new CLS_ReportBAL();

            string reportName = "GetNominaXTrabajador";
            CLS_ReportInfo reportInfo = BAL_REPORT.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0) reportInfo = new CLS_ReportInfo();

            CLS_Trabajadores_DAL DAL_Trabajador = new CLS_Trabajadores_DAL();

            reportInfo.Name = reportName;
            reportInfo.Description = "Reporte que obtiene la nómina del trabajador.";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.CUSTOMSQL;
            reportInfo.SQLStatement = DAL_Trabajador.GetConsultaReporteNominaXTrabajador();

            // Defines one mandatory text filter, @RFC, compared with = and shown as RFC.
            List<CLS_ReportQuestionInfo> dataInfos = new List<CLS_ReportQuestionInfo>();
            CLS_ReportQuestionInfo QuestionDef = new CLS_ReportQuestionInfo();
            // A null or empty rfc leaves DefaultValue unset; for example, rfc = "" gives a
            // question with no default.
            if (!string.IsNullOrEmpty(rfc))
                QuestionDef.DefaultValue = rfc;
            QuestionDef.FilterName = "@RFC";
            QuestionDef.FilterPrompt = "RFC";
            QuestionDef.FieldType = "TEXTO";
            QuestionDef.CompareOperator = "=";
            QuestionDef.Obligatorio = true;
            dataInfos.Add(QuestionDef);

            // The question list goes with the report only when the report is saved here.
            if (reportInfo.ActualizarPorChk)
                reportId = BAL_REPORT.Save(reportInfo, dataInfos);

            // Same id rule as getorCreateReportTrabajador: an existing id wins over the one
            // returned by Save.
            if (reportInfo.Id > 0) reportId = reportInfo.Id;

            return reportId;
        }

    }
}
