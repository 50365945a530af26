/*
 * Sets up the configuration records that let an integrator screen show a customer's invoices and
 * purchased products: SQL reports that ask for an @RFC value, subsets that show those reports with
 * Excel export, buttons that open them from the integrator's main and detail sections and from the
 * invoice subset, plus a search filter and a field view over the gMaestraSAT book. Most calls
 * chain downward: a button method calls a subset method, and the subset method saves its report
 * through a report method to get the subset's SourceId. Subsets and the invoice report are
 * reloaded and have their settings rewritten and saved on every call. Buttons and the filter are
 * created only when a lookup finds none. Button icons are first written from embedded resources to
 * a folder under the startup path and then uploaded under the global user's initials.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    // these names stand in two of the referenced namespaces: the one this file means
    using CLS_Book = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book;
    using CLS_Template = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template;
    using CLS_TemplateFilters_Detail = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail;

    /// <summary>
    /// Holds no fields, so each method builds its own business objects and the methods can be
    /// called in any order on any instance.
    /// </summary>
    public class CLS_Clientes_BAL
    {
        /// <summary>
        /// Loads the subset coded "Subset-FacturasCliente", or starts a blank one when none is
        /// found, then overwrites every setting shown and saves it. A loaded subset is reused as
        /// the object passed to Save. Each call also re-saves the invoice report, because SourceId
        /// comes from getorCreateReportFacturasCliente.
        /// </summary>
        public CLS_SubsetInfo createDefaultSubset()
        {
            CLS_SubSet BALSubSet = new CLS_SubSet();
            CLS_SubsetInfo SubsetConfig = BALSubSet.GetSubSetConfiguration("Subset-FacturasCliente");

            // A null lookup means the subset does not exist yet, so a fresh info object is filled
            // in and saved as new.
            if (SubsetConfig == null)
                SubsetConfig = new CLS_SubsetInfo();

            SubsetConfig.Code = "Subset-FacturasCliente";
            SubsetConfig.SourceType = CLS_SubsetInfo.eSubSetSourceType.Report;
            SubsetConfig.SourceId = getorCreateReportFacturasCliente();
            SubsetConfig.Title = "FacturasCliente";
            SubsetConfig.DisplayEmailButton = false;
            SubsetConfig.DisplayExcelButton = true;
            SubsetConfig.DisplayPreviewButton = false;
            SubsetConfig.AllowNew = false;
            SubsetConfig.AllowEdit = false;
            // The subset is read-only with multi-select, and both new and edit are off; only the
            // Excel button is shown.
            SubsetConfig.ReadOnly = true;
            SubsetConfig.MultiSelect = true;
            // The Id returned by Save is stored back so callers can read SubsetConfig.Id, which
            // becomes a button's OptionTypeId or an integrator association.
            SubsetConfig.Id = BALSubSet.Save(SubsetConfig);

            return SubsetConfig;
        }

        /// <summary>
        /// Returns the id of the "Facturas por Cliente" filter on the gMaestraSAT book's template,
        /// creating it when a search by template id and description finds nothing. Throws when the
        /// template has no positive Id.
        /// </summary>
        public int getOrCreateDefaultFilter()
        {
            int FilterId = 0;

            CLS_Template templateGMaestraSAT = new CLS_Template(new CLS_gMaestraSAT_DAL().BookName);

            if (templateGMaestraSAT != null && templateGMaestraSAT.Id > 0)
            {
                string description = "Facturas por Cliente";
                // The same object serves as search criteria and, when nothing matches, as the new
                // filter, so the saved filter carries the TemplateId and description that a later
                // search looks for.
                CLS_TemplateFilters filtrosBusqueda = new CLS_TemplateFilters() { TemplateId = templateGMaestraSAT.Id, FilterDescription = description };
                List<CLS_TemplateFilters> lstTplFilter = CLS_TemplateFilters.FindBy(filtrosBusqueda);

                if (lstTplFilter == null || lstTplFilter.Count <= 0)
                {
                    if (filtrosBusqueda.FilterCollection == null)
                        filtrosBusqueda.FilterCollection = new List<CLS_TemplateFilters_Detail>();

                    // One asked, mandatory detail binds the text field RFCReceptorSAT in section
                    // "E" to the variable @RFC with "=", so the user must enter a customer RFC.
                    filtrosBusqueda.FilterCollection.Add(new CLS_TemplateFilters_Detail
                    {
                        Ask = true,
                        FieldBookType = "TEXTO",
                        FieldDescription = "RFC Cliente",
                        FieldName = "RFCReceptorSAT",
                        Obligatorio = true,
                        Operator = "=",
                        SectionType = "E",
                        VariableName = "@RFC"
                    });

                    // Produces "[CanceladoSAT] = 0 AND [OrigenSAT] = 'Clientes' AND
                    // [RFCReceptorSAT] = @RFC", which selects non-cancelled rows from origin
                    // 'Clientes' whose receptor RFC equals the asked value.
                    filtrosBusqueda.FilterSelection = string.Format(
                        "[{0}] = 0 AND [{1}] = 'Clientes' AND [{2}] = @RFC"
                        , "CanceladoSAT"
                        , "OrigenSAT"
                        , "RFCReceptorSAT"
                    );
                    filtrosBusqueda.ModifiedQuery = true;

                    FilterId = filtrosBusqueda.Save();
                }
                else
                {
                    // With several matches the first one's FilterId is used and the rest are
                    // ignored.
                    FilterId = lstTplFilter[0].FilterId;
                }
            }
            else
            {
                // The message always names "gMaestra", whatever BookName holds.
                throw new Exception(string.Format("No fue posible encontra la plantilla del book {0}", "gMaestra"));
            }

            return FilterId;
        }

        /// <summary>
        /// Builds the "FacturasCliente" view from the fields of the gMaestraSAT book's template. It
        /// hides or shows chosen fields, orders them by tab index, formats the amounts and returns
        /// the id from Save. Any exception is rethrown as a new exception whose message is prefixed
        /// with the method name; only the message is carried over.
        /// </summary>
        public int getOrCreateDefaultView()
        {
            try
            {
                CLS_View templateGMaestraSATESView = new CLS_View();
                CLS_Book BALBook = new CLS_Book();
                CLS_BookInfo BookInfo = BALBook.GetBook(new CLS_gMaestraSAT_DAL().BookName);

                // The source template is found through the book's TemplateId. The template named
                // "FacturasCliente" is looked up only to reuse its Id.
                CLS_Template origTemplate = new CLS_Template(BookInfo.TemplateId);
                CLS_Template destTemplate = new CLS_Template("FacturasCliente");

                templateGMaestraSATESView.Description = "FacturasCliente";

                templateGMaestraSATESView.Fields = origTemplate.Fields;
                templateGMaestraSATESView.BookId = BookInfo.Id;
                templateGMaestraSATESView.ParentTemplate = BookInfo.TemplateId;

                // When a "FacturasCliente" template already exists, its Id is given to the view so
                // Save targets that record instead of adding another one.
                if (destTemplate != null && destTemplate.Id > 0)
                {
                    templateGMaestraSATESView.Id = destTemplate.Id;
                }

                //Datos a ocultar
                CLS_Template_Fields nombreEmisorSAT = templateGMaestraSATESView.Fields.GetField("RazonSocialEmisorSAT", 'E');
                CLS_Template_Fields rfcEmisorSAT = templateGMaestraSATESView.Fields.GetField("RFCEmisorSAT", 'E');
                CLS_Template_Fields nombreReceptorSAT = templateGMaestraSATESView.Fields.GetField("RazonSocialReceptorSAT", 'E');
                CLS_Template_Fields rfcReceptorSAT = templateGMaestraSATESView.Fields.GetField("RFCReceptorSAT", 'E');

                CLS_Template_Fields monedaSAT = templateGMaestraSATESView.Fields.GetField("MonedaSAT", 'E');

                CLS_Template_Fields origenSAT = templateGMaestraSATESView.Fields.GetField("OrigenSAT", 'E');
                CLS_Template_Fields serieSAT = templateGMaestraSATESView.Fields.GetField("SerieSAT", 'E');
                CLS_Template_Fields folioSAT = templateGMaestraSATESView.Fields.GetField("FolioSAT", 'E');
                CLS_Template_Fields uuidSAT = templateGMaestraSATESView.Fields.GetField("UUIDSAT", 'E');
                CLS_Template_Fields fechaDiferidaSAT = templateGMaestraSATESView.Fields.GetField("FechaFacturacionSAT", 'E');
                CLS_Template_Fields fechaTimbradoSAT = templateGMaestraSATESView.Fields.GetField("FechaTimbradoSAT", 'E');
                CLS_Template_Fields subtotalSAT = templateGMaestraSATESView.Fields.GetField("SubtotalSAT", 'E');
                CLS_Template_Fields ivaSAT = templateGMaestraSATESView.Fields.GetField("IvaSAT", 'E');
                CLS_Template_Fields totalSAT = templateGMaestraSATESView.Fields.GetField("TotalSAT", 'E');

                //Ocultar campos
                nombreEmisorSAT.Hide = true;
                rfcEmisorSAT.Hide = true;
                nombreReceptorSAT.Hide = true;
                rfcReceptorSAT.Hide = true;
                monedaSAT.Hide = false;
                origenSAT.Hide = true;
                fechaDiferidaSAT.Hide = false;
                fechaTimbradoSAT.Hide = false;
                subtotalSAT.Hide = false;
                ivaSAT.Hide = false;
                totalSAT.Hide = false;
                uuidSAT.Hide = true;

                // Indexes rise in steps of 4, from serie at 4 to currency at 40, which leaves free
                // positions between neighbours. Hidden fields such as UUID and receptor name also
                // get a slot.
                serieSAT.TabIndex = 4;
                folioSAT.TabIndex = 8;
                uuidSAT.TabIndex = 12;
                fechaDiferidaSAT.TabIndex = 16;
                fechaTimbradoSAT.TabIndex = 20;
                nombreReceptorSAT.TabIndex = 24;
                subtotalSAT.TabIndex = 28;
                ivaSAT.TabIndex = 32;
                totalSAT.TabIndex = 36;
                monedaSAT.TabIndex = 40;

                // "c2" is the .NET currency format with two decimals, rendered in the current
                // culture.
                subtotalSAT.DisplayFormat = "c2";
                ivaSAT.DisplayFormat = "c2";
                totalSAT.DisplayFormat = "c2"; 
                return templateGMaestraSATESView.Save();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_Clientes_BAL.getOrCreateDefaultView: {0}", ex.Message));
            }
        }

        /// <summary>
        /// When IntegradorId is positive and the main section has no button with this prompt, adds
        /// a FilteredReport button that opens the invoice subset, passing the RFC as FILTER_PARM01.
        /// Always returns true; a non-positive id leaves everything untouched.
        /// </summary>
        public bool addButon2Integrador(int IntegradorId)
        {
            string iconFilePath = "";
            int iconId = 0;

            if (IntegradorId > 0)
            {
                CLS_Button BALButtons = new CLS_Button();

                CLS_ButtonInfo ButtonInfo = new CLS_ButtonInfo
                {
                    IdConfiguracion = IntegradorId,
                    ProgramName = "Integrador",
                    ProgramSectionName = "IntegradorPrincipal",
                    Prompt = "SAT Facturas X Cliente"
                };

                // The four values set in the initializer act as the search criteria, so a button
                // counts as a duplicate only for the same integrator, program, section and prompt.
                var lstButton = BALButtons.FindBy(ButtonInfo);
                if ((lstButton == null || !(lstButton.Count > 0)))
                {
                    // The search values are set again, then the rest of the button definition is
                    // added onto the same object.
                    ButtonInfo.IdConfiguracion = IntegradorId;
                    ButtonInfo.ProgramName = "Integrador";
                    ButtonInfo.ProgramSectionName = "IntegradorPrincipal";
                    ButtonInfo.Prompt = "SAT Facturas X Cliente";
                    ButtonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.FilteredReport;
                    ButtonInfo.Description = "Mediante esta opción usted podrá visualizar los comprobantes de su cliente.";
                    ButtonInfo.MinetraParameters = "FILTER_PARM01=&RFC";//FilteredReport
                    // The button's OptionTypeId holds the invoice subset's Id as text. Getting it
                    // re-saves that subset and its report.
                    ButtonInfo.OptionTypeId = createDefaultSubset().Id.ToString();
                    ButtonInfo.Order = 1;
                    ButtonInfo.ProcessType = CLS_ButtonInfo.eType.SQLStatement;

                    //Buscar y hacer la imagen del icono
                    iconFilePath = GetResourceIcon_Path("BtnVerRPT");
                    // Save is called only inside this branch. When no icon file exists, no button
                    // is stored, although the subset and report have already been saved.
                    if (!string.IsNullOrEmpty(iconFilePath) && File.Exists(iconFilePath))
                    {
                        ButtonInfo.IconPath = iconFilePath;
                        iconId = BALButtons.Save(ButtonInfo);
                        // The icon is uploaded after Save because it needs the new button id.
                        BALButtons.UploadIconImageFile(iconId, iconFilePath, gUsuario.Iniciales);
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Same steps as addButon2Integrador but for the "IntegradorDetalle" section. Since the
        /// section is part of the search, each section gets its own button.
        /// </summary>
        public bool addButon2IntegradorDetalle(int IntegradorId)
        {
            string iconFilePath = "";
            int iconId = 0;

            if (IntegradorId > 0)
            {
                CLS_Button BALButtons = new CLS_Button();

                CLS_ButtonInfo ButtonInfo = new CLS_ButtonInfo
                {
                    IdConfiguracion = IntegradorId,
                    ProgramName = "Integrador",
                    ProgramSectionName = "IntegradorDetalle",
                    Prompt = "SAT Facturas X Cliente"
                };

                var lstButton = BALButtons.FindBy(ButtonInfo);
                if ((lstButton == null || !(lstButton.Count > 0)))
                {
                    ButtonInfo.IdConfiguracion = IntegradorId;
                    ButtonInfo.ProgramName = "Integrador";
                    ButtonInfo.ProgramSectionName = "IntegradorDetalle";
                    ButtonInfo.Prompt = "SAT Facturas X Cliente";
                    ButtonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.FilteredReport;
                    ButtonInfo.Description = "Mediante esta opción usted podrá visualizar los comprobantes de su cliente.";
                    ButtonInfo.MinetraParameters = "FILTER_PARM01=&RFC";//FilteredReport
                    ButtonInfo.OptionTypeId = createDefaultSubset().Id.ToString();
                    ButtonInfo.Order = 1;
                    ButtonInfo.ProcessType = CLS_ButtonInfo.eType.SQLStatement;

                    //Buscar y hacer la imagen del icono
                    iconFilePath = GetResourceIcon_Path("BtnVerRPT");
                    if (!string.IsNullOrEmpty(iconFilePath) && File.Exists(iconFilePath))
                    {
                        ButtonInfo.IconPath = iconFilePath;
                        iconId = BALButtons.Save(ButtonInfo);
                        BALButtons.UploadIconImageFile(iconId, iconFilePath, gUsuario.Iniciales);
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Adds two buttons to the given subset: a report button that shows a voucher through the
        /// default print format, and a button that runs AuditaNET.exe to show its XML. Each button
        /// is looked up separately, so a missing one is added even when the other exists.
        /// </summary>
        public bool addButontoSubset(int subsetId)
        {
            string iconFilePath = "";
            int iconId = 0;

            CLS_gComproanteSAT_BAL comproanteBAL = new CLS_gComproanteSAT_BAL();
            // The print format is fetched or created before subsetId is checked, so it is created
            // even when subsetId is not positive.
            int defaultFormatPrintId = comproanteBAL.GetOrCreateDefaultFormatPrint();

            if (subsetId > 0)
            {
                CLS_Button BALButtons = new CLS_Button();

                CLS_ButtonInfo ButtonInfo = new CLS_ButtonInfo
                {
                    IdConfiguracion = subsetId,
                    ProgramName = "Minetra",
                    ProgramSectionName = "Subconjunto",
                    Prompt = "Visualizar Comprobante Cliente"
                };

                //Agregar boton Ver Comprobante
                var lstButton = BALButtons.FindBy(ButtonInfo);
                if ((lstButton == null || !(lstButton.Count > 0)))
                {
                    ButtonInfo.IdConfiguracion = subsetId;
                    ButtonInfo.ProgramName = "Minetra";
                    ButtonInfo.ProgramSectionName = "Subconjunto";
                    ButtonInfo.Prompt = "Visualizar Comprobante Cliente";
                    ButtonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Reports;
                    ButtonInfo.Description = "Mediante esta opción usted podrá visualizar los comprobantes de sus Clientes.";
                    ButtonInfo.ExeFullPath = "";
                    ButtonInfo.ExeParameters = "";
                    ButtonInfo.OptionTypeId = "0";
                    ButtonInfo.Order = 1;
                    ButtonInfo.ProcessType = CLS_ButtonInfo.eType.SQLStatement;

                    //Buscar y hacer el formato de impresion
                    ButtonInfo.OptionTypeId = defaultFormatPrintId.ToString();
                    // Maps FILTER_RESP01 to the &ID token.
                    ButtonInfo.MinetraParameters = "FILTER_RESP01=&ID";

                    //Buscar y hacer la imagen del icono
                    iconFilePath = GetResourceIcon_Path("BtnVerRPT");
                    if (!string.IsNullOrEmpty(iconFilePath) && File.Exists(iconFilePath))
                    {
                        ButtonInfo.IconPath = iconFilePath;
                        iconId = BALButtons.Save(ButtonInfo);
                        BALButtons.UploadIconImageFile(iconId, iconFilePath, gUsuario.Iniciales);
                    }
                }

                //Agregar boton Ver XML
                ButtonInfo = new CLS_ButtonInfo
                {
                    IdConfiguracion = subsetId,
                    ProgramName = "Minetra",
                    ProgramSectionName = "Subconjunto",
                    Prompt = "Visualizar XML Cliente"
                };

                lstButton = BALButtons.FindBy(ButtonInfo);
                if ((lstButton == null || !(lstButton.Count > 0)))
                {
                    // MinetraExe runs ExeFullPath with ExeParameters, whose tokens are &USR,
                    // &PASS, the literal VERXMLPAGOS and &ID. OptionTypeId and MinetraParameters
                    // are left unset for this button.
                    ButtonInfo.ProcessType = CLS_ButtonInfo.eType.MinetraExe;
                    ButtonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.None;
                    ButtonInfo.Description = "Mediante esta opción usted podrá visualizar los XML de sus Clientes.";
                    ButtonInfo.ExeFullPath = "AuditaNET.exe";
                    ButtonInfo.ExeParameters = "&USR &PASS VERXMLPAGOS &ID";
                    // Order 2 puts it after the voucher button, which has Order 1.
                    ButtonInfo.Order = 2;

                    //Buscar y hacer la imagen del icono
                    iconFilePath = GetResourceIcon_Path("BtnVerXML");
                    if (!string.IsNullOrEmpty(iconFilePath) && File.Exists(iconFilePath))
                    {
                        ButtonInfo.IconPath = iconFilePath;
                        iconId = BALButtons.Save(ButtonInfo);
                        BALButtons.UploadIconImageFile(iconId, iconFilePath, gUsuario.Iniciales);
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Writes the embedded image for a button key into the "CXCTmp" folder under the
        /// application startup path, creating the folder if needed, and returns the file path.
        /// Names follow "key_yyyyMMddHHmmss.PNG", so calls within the same second reuse and
        /// overwrite one file. Files are not removed here.
        /// </summary>
        private string GetResourceIcon_Path(string btn)
        {
            try
            {
                var tmpPath = Path.Combine(Application.StartupPath, "CXCTmp");
                var fileName = string.Format("{0}_{1}.PNG", btn, DateTime.Now.ToString("yyyyMMddHHmmss"));
                var filePath = Path.Combine(tmpPath, fileName);

                if (!Directory.Exists(tmpPath))
                {
                    Directory.CreateDirectory(tmpPath);
                }

                // Only "BtnVerRPT" and "BtnVerXML" write a file. Any other key still returns a
                // path, but no file is written there, so the callers' File.Exists check fails and
                // nothing is saved.
                switch (btn)
                {
                    case "BtnVerRPT":
                        using (var img = Resources.Reports_icon) img.Save(filePath);
                        break;
                    case "BtnVerXML":
                        using (var img = Resources.XML_Data_2) img.Save(filePath);
                        break;
                }

                return filePath;
            }
            catch (Exception ErrorDesconocido)
            {
                throw ErrorDesconocido;
            }
        }

        /// <summary>
        /// Creates or refreshes the invoice subset and saves an association of its Id and Title to
        /// the integrator. No lookup runs before Save here, so whether repeated calls add
        /// duplicates depends on Save.
        /// </summary>
        public void addSubset2Integrador(int IntegradorId)
        {
            CLS_SubsetInfo SubsetCfg = createDefaultSubset();
            CLS_SubConjuntosIntegradorBAL IntegradorSubSetAssoc = new CLS_SubConjuntosIntegradorBAL();
            CLS_SubConjuntosIntegradorInfo IntegradorSubSet = new CLS_SubConjuntosIntegradorInfo
            {
                IntegradorId = IntegradorId,
                SubconjuntoId = SubsetCfg.Id,
                SubconjuntoName = SubsetCfg.Title
            };

            IntegradorSubSetAssoc.Save(IntegradorSubSet);
        }

        public int getorCreateReportProductosCliente()
        {
            int ReportId = 0;

            CLS_ReportBAL BALReports = new CLS_ReportBAL();
            string name = "GetProductsClient";
            CLS_ReportInfo ReportInfo = BALReports.GetReport(name);

            // A report found with a non-positive Id is treated as missing and rebuilt from
            // scratch.
            if (ReportInfo == null || !(ReportInfo.Id > 0))
                ReportInfo = new CLS_ReportInfo();

            ReportInfo.Name = name;
            ReportInfo.Description = "Productos adquiridos por cliente.";
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            ReportInfo.SQLStatement = Resources.GetProductsClient;

            List<CLS_ReportQuestionInfo> reportQuestions = new List<CLS_ReportQuestionInfo>();
            CLS_ReportQuestionInfo reportQuestion = new CLS_ReportQuestionInfo
            {
                FilterName = "@RFC",
                FilterPrompt = "RFC",
                FieldType = "TEXTO",
                CompareOperator = "=",
                Obligatorio = true
            };
            reportQuestions.Add(reportQuestion);

            // ActualizarPorChk comes from the loaded report, or from the default of a freshly
            // built one.
            if (ReportInfo.ActualizarPorChk)
                ReportId = BALReports.Save(ReportInfo, reportQuestions);

            // When ReportInfo.Id is still not positive after Save, the value returned by Save is
            // kept.
            if (ReportInfo.Id > 0)
                ReportId = ReportInfo.Id;

            return ReportId;
        }

        /// <summary>
        /// Loads or creates the subset coded "eProductClient", sets it to show the products report
        /// with Excel export, and saves it. Unlike the invoice subset it also turns off delete, and
        /// it leaves ReadOnly and MultiSelect at their stored or default values.
        /// </summary>
        public CLS_SubsetInfo getOrCreateProductClientSubset()
        {
            CLS_SubSet BALSubSet = new CLS_SubSet();
            CLS_SubsetInfo SubsetConfig = BALSubSet.GetSubSetConfiguration("eProductClient");

            if (SubsetConfig == null)
                SubsetConfig = new CLS_SubsetInfo();

            SubsetConfig.AllowDelete = false;
            SubsetConfig.AllowEdit = false;
            SubsetConfig.AllowNew = false;
            SubsetConfig.Code = "eProductClient";
            SubsetConfig.Title = "Productos por cliente.";
            SubsetConfig.SourceType = CLS_SubsetInfo.eSubSetSourceType.Report;
            // Getting the SourceId runs the products report method, which saves that report only
            // when its ActualizarPorChk flag is set.
            SubsetConfig.SourceId = getorCreateReportProductosCliente();
            SubsetConfig.DisplayEmailButton = false;
            SubsetConfig.DisplayExcelButton = true;
            SubsetConfig.DisplayPreviewButton = false;
            SubsetConfig.Id = BALSubSet.Save(SubsetConfig);

            return SubsetConfig;
        }

        /// <summary>
        /// Product-report counterpart of addButon2Integrador for the main section. It is told apart
        /// from the invoice button only by its prompt, and it points at the "eProductClient"
        /// subset.
        /// </summary>
        public bool addProductsClientButon2Integrador(int IntegradorId)
        {
            string iconFilePath = "";
            int iconId = 0;

            if (IntegradorId > 0)
            {
                CLS_Button BALButtons = new CLS_Button();

                CLS_ButtonInfo ButtonInfo = new CLS_ButtonInfo
                {
                    IdConfiguracion = IntegradorId,
                    ProgramName = "Integrador",
                    ProgramSectionName = "IntegradorPrincipal",
                    Prompt = "SAT Productos X Cliente"
                };

                var lstButton = BALButtons.FindBy(ButtonInfo);
                if ((lstButton == null || !(lstButton.Count > 0)))
                {
                    ButtonInfo.IdConfiguracion = IntegradorId;
                    ButtonInfo.ProgramName = "Integrador";
                    ButtonInfo.ProgramSectionName = "IntegradorPrincipal";
                    ButtonInfo.Prompt = "SAT Productos X Cliente";
                    ButtonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.FilteredReport;
                    ButtonInfo.Description = "Mediante esta opción usted podrá visualizar los productos de su cliente.";
                    ButtonInfo.MinetraParameters = "FILTER_PARM01=&RFC";//FilteredReport
                    ButtonInfo.OptionTypeId = getOrCreateProductClientSubset().Id.ToString();
                    ButtonInfo.Order = 1;
                    ButtonInfo.ProcessType = CLS_ButtonInfo.eType.SQLStatement;

                    //Buscar y hacer la imagen del icono
                    iconFilePath = GetResourceIcon_Path("BtnVerRPT");
                    if (!string.IsNullOrEmpty(iconFilePath) && File.Exists(iconFilePath))
                    {
                        ButtonInfo.IconPath = iconFilePath;
                        iconId = BALButtons.Save(ButtonInfo);
                        BALButtons.UploadIconImageFile(iconId, iconFilePath, gUsuario.Iniciales);
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Same as addProductsClientButon2Integrador but for the "IntegradorDetalle" section. Its
        /// button is also saved only when the icon file exists.
        /// </summary>
        public bool addProductsClientButon2IntegradorDetalle(int IntegradorId)
        {
            string iconFilePath = "";
            int iconId = 0;

            if (IntegradorId > 0)
            {
                CLS_Button BALButtons = new CLS_Button();

                CLS_ButtonInfo ButtonInfo = new CLS_ButtonInfo
                {
                    IdConfiguracion = IntegradorId,
                    ProgramName = "Integrador",
                    ProgramSectionName = "IntegradorDetalle",
                    Prompt = "SAT Productos X Cliente"
                };

                var lstButton = BALButtons.FindBy(ButtonInfo);
                if ((lstButton == null || !(lstButton.Count > 0)))
                {
                    ButtonInfo.IdConfiguracion = IntegradorId;
                    ButtonInfo.ProgramName = "Integrador";
                    ButtonInfo.ProgramSectionName = "IntegradorDetalle";
                    ButtonInfo.Prompt = "SAT Productos X Cliente";
                    ButtonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.FilteredReport;
                    ButtonInfo.Description = "Mediante esta opción usted podrá visualizar los productos de su cliente.";
                    ButtonInfo.MinetraParameters = "FILTER_PARM01=&RFC";//FilteredReport
                    ButtonInfo.OptionTypeId = getOrCreateProductClientSubset().Id.ToString();
                    ButtonInfo.Order = 1;
                    ButtonInfo.ProcessType = CLS_ButtonInfo.eType.SQLStatement;

                    //Buscar y hacer la imagen del icono
                    iconFilePath = GetResourceIcon_Path("BtnVerRPT");
                    if (!string.IsNullOrEmpty(iconFilePath) && File.Exists(iconFilePath))
                    {
                        ButtonInfo.IconPath = iconFilePath;
                        iconId = BALButtons.Save(ButtonInfo);
                        BALButtons.UploadIconImageFile(iconId, iconFilePath, gUsuario.Iniciales);
                    }
                }
            }

            return true;
        }

        public int getorCreateReportFacturasCliente()
        {
            int ReportId = 0;

            CLS_ReportBAL BALReports = new CLS_ReportBAL();
            string name = "eFacturasCliente";
            CLS_ReportInfo ReportInfo = BALReports.GetReport(name);

            CLS_MAESTRA ClaseMaestra = new CLS_MAESTRA();
            // The actual header table name behind "gComprobanteSATENC" is resolved so it can be
            // placed into the SQL text.
            string headerTableName = ClaseMaestra.GetHeaderTableName("gComprobanteSATENC");

            //Se instancia e configura si no existe
            if (ReportInfo == null || !(ReportInfo.Id > 0))
                ReportInfo = new CLS_ReportInfo();

            ReportInfo.Name = name;
            ReportInfo.Description = "Obtiene las facturas del cliente seleccionado.";
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            // String.Replace swaps every "@COMPROBANTEENC" in the resource SQL for the resolved
            // table name.
            ReportInfo.SQLStatement = Resources.GetFacturasCliente.Replace("@COMPROBANTEENC", headerTableName);

            List<CLS_ReportQuestionInfo> reportQuestions = new List<CLS_ReportQuestionInfo>();
            CLS_ReportQuestionInfo reportQuestion = new CLS_ReportQuestionInfo
            {
                FilterName = "@RFC",
                FilterPrompt = "RFC",
                FieldType = "TEXTO",
                CompareOperator = "=",
                Obligatorio = true
            };
            reportQuestions.Add(reportQuestion);

            // Unlike the products report, Save runs on every call, so the stored SQL and question
            // are refreshed each time a subset or button is set up.
            ReportId = BALReports.Save(ReportInfo, reportQuestions);

            if (ReportInfo.Id > 0)
                return ReportInfo.Id;
            else
                return ReportId;
        }
    }
}
