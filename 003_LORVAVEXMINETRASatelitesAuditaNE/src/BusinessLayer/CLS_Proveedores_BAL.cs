/*
 * Sets up the records a host framework needs to list a supplier's invoices and products: SQL
 * reports, subsets built on those reports, a template filter, a template view, and buttons that
 * open them. Each button method searches for its button by configuration id, program, section and
 * prompt, and only when none is found fills it in, builds the subset it points to, writes an icon
 * PNG to disk, saves the button and uploads the icon. Building a subset first saves its report, so
 * the report id exists before the subset is saved, and the subset id exists before the button that
 * refers to it. The class keeps no state: each method creates its own framework objects, so its
 * methods can be called in any order.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.CFDLib.QueryExecutor;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using static LORVAVEX.EVRERA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    // these names stand in two of the referenced namespaces: the one this file means
    using CLS_Book = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book;
    using CLS_Template = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template;
    using CLS_TemplateFilters_Detail = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail;

    /// <summary>
    /// Has no fields; each call starts from fresh lookups, and repeat calls find the stored records
    /// again by their fixed codes, names or prompts.
    /// </summary>
    public class CLS_Proveedores_BAL
    {

        /// <summary>
        /// Loads the subset stored under the code "Subset-FacturasProveedor" and then overwrites
        /// every setting listed below on each call, so an existing record is reset to these values
        /// rather than left as found.
        /// </summary>
        public CLS_SubsetInfo createDefaultSubset()
        {
        CLS_SubSet oClase = new CLS_SubSet();
        CLS_SubsetInfo infoConjunto = oClase.GetSubSetConfiguration("Subset-FacturasProveedor");
        // A null lookup gives an empty object, which the assignments below fill before it is
        // saved.
        if (infoConjunto == null) infoConjunto = new CLS_SubsetInfo();

        infoConjunto.Code = "Subset-FacturasProveedor";
        infoConjunto.SourceType = CLS_SubsetInfo.eSubSetSourceType.Query;
        // Goes with the Query source type: the source is the invoice report's id, and that call
        // saves the report before this subset is saved.
        infoConjunto.SourceId = getorCreateReportFacturasSupplier();
        infoConjunto.Title = "FacturasProveedor";
        infoConjunto.DisplayEmailButton = false;
        infoConjunto.DisplayExcelButton = true;
        infoConjunto.DisplayPreviewButton = false;
        infoConjunto.AllowNew = false;
        infoConjunto.AllowEdit = false;
        infoConjunto.ReadOnly = true;
        infoConjunto.MultiSelect = true;

        // Save's return is written back into Id, so callers can read the saved id from the
        // returned object; the button methods use it as their OptionTypeId.
        infoConjunto.Id = oClase.Save(infoConjunto);

        return infoConjunto;
    }

        /// <summary>
        /// Crear/actualizar filtro estándar
        /// </summary>
        /// <returns>ID del filtro</returns>
        public int getOrCreateDefaultFilter()
        {
            // Result is set on both branches below; the only other outcome is the exception when
            // the template is not found.
            int result = 0;

            // The template is looked up by the book name from the data layer object; a null
            // template or an Id that is not positive ends in the exception below.
            CLS_Template plantilla = new CLS_Template(new CLS_gMaestraSAT_DAL().BookName);
            if (plantilla != null && plantilla.Id > 0)
            {
                string Description = "Facturas por Proveedor";
                // The same object is the search key (template id plus description) and, when
                // nothing matches, the record that gets saved.
                CLS_TemplateFilters filtro = new CLS_TemplateFilters() { TemplateId = plantilla.Id, FilterDescription = Description };
                List<CLS_TemplateFilters> existentes = CLS_TemplateFilters.FindBy(filtro);
                // Null and empty both count as not found. When a match exists it is returned
                // unchanged, so edits to the detail or selection below do not reach a filter
                // already stored.
                if (existentes == null || existentes.Count <= 0)
                {
                    if (filtro.FilterCollection == null) filtro.FilterCollection = new List<CLS_TemplateFilters_Detail>();

                    // One required text detail, asked of the user, that ties the variable @RFC to
                    // field RFCEmisorSAT in section "E".
                    filtro.FilterCollection.Add(new CLS_TemplateFilters_Detail() { Ask = true, FieldBookType = "TEXTO", FieldDescription = "RFC Proveedor", FieldName = "RFCEmisorSAT", Obligatorio = true, Operator = "=", SectionType = "E", VariableName = "@RFC" });
                    // Expands to "[CanceladoSAT] = 0 AND [OrigenSAT] = 'Proveedores' AND
                    // [RFCEmisorSAT] = @RFC"; the @RFC here must match the VariableName of the
                    // detail above.
                    filtro.FilterSelection = string.Format("[{0}] = 0 AND [{1}] = 'Proveedores' AND [{2}] = @RFC", "CanceladoSAT", "OrigenSAT", "RFCEmisorSAT");
                    filtro.ModifiedQuery = true;
                    result = filtro.Save();
                }
                else
                {
                    // With several matches, the first in the returned list wins.
                    result = existentes[0].FilterId;
                }
            }
            else
            {
                // The message names the literal "gMaestra", not the BookName value that was
                // searched.
                throw new Exception(string.Format("No fue posible encontra la plantilla del book {0}", "gMaestra"));
            }

            return result;
        }

        /// <summary>
        /// Modifica la vista estándar y define las Columnas que se mostrarán en dicha vista
        /// </summary>
        /// <returns>ID de la vista</returns>
        public int getOrCreateDefaultView()
        {
            // Any failure is rethrown as a new Exception whose message is this method's name plus
            // the original message; the original exception is not attached as inner exception.
            try
            {
                //Crear vista
                CLS_View vista = new CLS_View();
                CLS_Book objBook = new CLS_Book();
                // The book is found by the data layer's book name, and its TemplateId gives the
                // base template whose fields the view starts from.
                CLS_BookInfo book = objBook.GetBook(new CLS_gMaestraSAT_DAL().BookName);
                CLS_Template templateBase = new CLS_Template(book.TemplateId);

                //Nombre de la Plantilla
                string Description = "FacturasProveedor"; 
                // A template named "FacturasProveedor" is looked up; when it exists with a
                // positive Id, that Id is copied to the view below, so repeat calls save under the
                // same id instead of leaving Id unset.
                CLS_Template templateSistema = new CLS_Template(Description);

                vista.Description = Description;
                vista.Fields = templateBase.Fields;
                vista.BookId = book.Id;
                vista.ParentTemplate = book.TemplateId;
                if (templateSistema != null && templateSistema.Id > 0)
                {
                    vista.Id = templateSistema.Id;
                }
                // Each of these fourteen lookups uses section 'E'. The results are used below
                // without a null check, so if any name is not found the assignment fails and the
                // catch above rewraps the error.
                CLS_Template_Fields RazonSocialEmisorSAT = vista.Fields.GetField("RazonSocialEmisorSAT", 'E');
                CLS_Template_Fields RFCEmisorSAT = vista.Fields.GetField("RFCEmisorSAT", 'E');
                CLS_Template_Fields RazonSocialReceptorSAT = vista.Fields.GetField("RazonSocialReceptorSAT", 'E');
                CLS_Template_Fields RFCReceptorSAT = vista.Fields.GetField("RFCReceptorSAT", 'E');
                CLS_Template_Fields MonedaSAT = vista.Fields.GetField("MonedaSAT", 'E');
                CLS_Template_Fields OrigenSAT = vista.Fields.GetField("OrigenSAT", 'E');
                CLS_Template_Fields SerieSAT = vista.Fields.GetField("SerieSAT", 'E');
                CLS_Template_Fields FolioSAT = vista.Fields.GetField("FolioSAT", 'E');
                CLS_Template_Fields UUIDSAT = vista.Fields.GetField("UUIDSAT", 'E');
                CLS_Template_Fields FechaFacturacionSAT = vista.Fields.GetField("FechaFacturacionSAT", 'E');
                CLS_Template_Fields FechaTimbradoSAT = vista.Fields.GetField("FechaTimbradoSAT", 'E');
                CLS_Template_Fields SubtotalSAT = vista.Fields.GetField("SubtotalSAT", 'E');
                CLS_Template_Fields IvaSAT = vista.Fields.GetField("IvaSAT", 'E');
                CLS_Template_Fields TotalSAT = vista.Fields.GetField("TotalSAT", 'E');

                // Six fields are hidden (both RazonSocial fields, both RFC fields, OrigenSAT,
                // UUIDSAT) and six are shown (MonedaSAT, both dates, SubtotalSAT, IvaSAT,
                // TotalSAT); SerieSAT and FolioSAT keep whatever Hide the base template gave them.
                RazonSocialEmisorSAT.Hide = true;
                RFCEmisorSAT.Hide = true;
                RazonSocialReceptorSAT.Hide = true;
                RFCReceptorSAT.Hide = true;
                MonedaSAT.Hide = false;
                OrigenSAT.Hide = true;
                FechaFacturacionSAT.Hide = false;
                FechaTimbradoSAT.Hide = false;
                SubtotalSAT.Hide = false;
                IvaSAT.Hide = false;
                TotalSAT.Hide = false;
                UUIDSAT.Hide = true;

                // The tab order rises in steps of 4: Serie 4, Folio 8, UUID 12, FechaFacturacion
                // 16, FechaTimbrado 20, RazonSocialEmisor 24, Subtotal 28, Iva 32, Total 36,
                // Moneda 40. The RFC, receptor and OrigenSAT fields keep their base values.
                SerieSAT.TabIndex = 4;
                FolioSAT.TabIndex = 8;
                UUIDSAT.TabIndex = 12;
                FechaFacturacionSAT.TabIndex = 16;
                FechaTimbradoSAT.TabIndex = 20;
                RazonSocialEmisorSAT.TabIndex = 24;
                SubtotalSAT.TabIndex = 28;
                // "c2" is the .NET standard currency format with two decimals: under en-US culture
                // 1234.5 shows as $1,234.50, and the symbol and separators follow the current
                // culture.
                SubtotalSAT.DisplayFormat = "c2";
                IvaSAT.DisplayFormat = "c2";
                TotalSAT.DisplayFormat = "c2";

                IvaSAT.TabIndex = 32;
                TotalSAT.TabIndex = 36;
                MonedaSAT.TabIndex = 40;

                // The value Save returns is handed back as the view id.
                return vista.Save();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_Proveedores_BAL.getOrCreateDefaultView: {0}", ex.Message));
            }
        }



        /// <summary>
        /// Add Visualizar Facturas Proveedor Button al subconjunto seleccionado
        /// </summary>
        /// <returns>Button added</returns>
        public bool addButontoSubset(int subsetId)
        {
            string icon_path = "";
            int resultado = 0;

            // The print format option is fetched before the subsetId check, so it runs even when
            // subsetId is not positive. Its id becomes the first button's OptionTypeId.
            CLS_gComproanteSAT_BAL objFuncionesSat = new CLS_gComproanteSAT_BAL();
            int optionTypeId = objFuncionesSat.GetOrCreateDefaultFormatPrint();


            // A subsetId of zero or less skips both buttons, and the method still returns true.
            if (subsetId > 0)
            {
                CLS_Button objBoton = new CLS_Button();
                //Add primer boton Ver Facturas
                CLS_ButtonInfo IButton = new CLS_ButtonInfo() { IdConfiguracion = subsetId, ProgramName = "Minetra", ProgramSectionName = "Subconjunto", Prompt = "Visualizar Comprobante Proveedor" };
                List<CLS_ButtonInfo> lBotones = objBoton.FindBy(IButton);
                if (lBotones == null || !(lBotones.Count > 0))
                {
                    // These repeat the initializer's values, so the key that was searched is also
                    // the key that gets saved.
                    IButton.IdConfiguracion = subsetId;
                    IButton.ProgramName = "Minetra";
                    IButton.ProgramSectionName = "Subconjunto";
                    IButton.Prompt = "Visualizar Comprobante Proveedor";
                    IButton.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Print;
                    IButton.Description = "Mediante esta opción usted podrá visualizar los comprobantes de sus proveedores.";
                    IButton.ExeFullPath = "";
                    IButton.ExeParameters = "";
                    // Stored as text: the print format id from above, for example 7 becomes "7".
                    IButton.OptionTypeId = optionTypeId.ToString();
                    IButton.Order = 1;
                    IButton.ProcessType = CLS_ButtonInfo.eType.MinetraOption;

                    IButton.MinetraParameters = "FILTER_RESP01=&ID";

                    // GetResourceIcon_Path writes the PNG and returns its path. The button is
                    // saved only inside the existence check, so without an icon file nothing is
                    // stored for this button.
                    icon_path = GetResourceIcon_Path("BtnVerRPT");

                    if (!string.IsNullOrEmpty(icon_path))
                    {
                        if (System.IO.File.Exists(icon_path))
                        {
                            IButton.IconPath = icon_path;
                            resultado = objBoton.Save(IButton);
                            // The id returned by Save links the uploaded icon to the new button,
                            // recorded with the current user's initials from gUsuario.
                            objBoton.UploadIconImageFile(resultado, icon_path, gUsuario.Iniciales);
                        }
                    }
                }

                //Add segundo boton Ver XML

                IButton =
                    new CLS_ButtonInfo()
                    {
                        IdConfiguracion = subsetId,
                        ProgramName = "Minetra",
                        ProgramSectionName = "Subconjunto",
                        Prompt = "Visualizar XML Proveedor"
                    };

                // The second button is searched for by its own prompt, independently of the first,
                // so either one can exist without the other. Being a Process type, it carries an
                // executable and arguments instead of OptionTypeId and MinetraParameters.
                lBotones = objBoton.FindBy(IButton);
                if (lBotones == null || !(lBotones.Count > 0))
                {
                    IButton.ProcessType = CLS_ButtonInfo.eType.Process;
                    IButton.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.About;
                    IButton.Description = "Mediante esta opción usted podrá visualizar los XML de sus Proveedores.";
                    IButton.ExeFullPath = "AuditaNET.exe";
                    // These tokens are stored exactly as written and are left for the program that
                    // runs the button.
                    IButton.ExeParameters = "&USR &PASS VERXMLPAGOS &ID";
                    IButton.Order = 2;

                    icon_path = GetResourceIcon_Path("BtnVerXML");

                    if (!string.IsNullOrEmpty(icon_path))
                    {
                        if (System.IO.File.Exists(icon_path))
                        {
                            IButton.IconPath = icon_path;
                            resultado = objBoton.Save(IButton);
                            objBoton.UploadIconImageFile(resultado, icon_path, gUsuario.Iniciales);
                        }
                    }
                }
            }
            // Every path returns true, whether buttons were saved, already existed, or were
            // skipped; failures only surface as exceptions from the calls above.
            return true;
        }

        /// <summary>
        /// Add Facturas Proveedor Button al integrador seleccionado
        /// </summary>
        /// <returns>Button added</returns>
        public bool addButon2Integrador(int IntegradorId)
        {
            // Same find-or-create pattern for the main integrator section. This button opens a
            // Subset, and its OptionTypeId is the invoice subset id.
            string icon_path = "";
            int resultado = 0;

            if (IntegradorId > 0)
            {
            
               CLS_Button objBoton = new CLS_Button();
                //Add primer boton Ver Facturas
                CLS_ButtonInfo IButton = new CLS_ButtonInfo() { IdConfiguracion = IntegradorId, ProgramName = "Integrador", ProgramSectionName = "IntegradorPrincipal", Prompt = "SAT Facturas X Proveedor" };
                List<CLS_ButtonInfo> lBotones = objBoton.FindBy(IButton);
                if (lBotones == null || !(lBotones.Count > 0))
                {
                    IButton.IdConfiguracion = IntegradorId;
                    IButton.ProgramName = "Integrador";
                    IButton.ProgramSectionName = "IntegradorPrincipal";
                    IButton.Prompt = "SAT Facturas X Proveedor";
                    IButton.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Subset;
                    IButton.Description = "Mediante esta opción usted podrá visualizar los comprobantes de su proveedor.";
                    IButton.MinetraParameters = "FILTER_PARM01=&RFC";
                    // createDefaultSubset runs only when the button is missing, and it saves the
                    // report and subset before the icon check. So with no icon file, the subset is
                    // still stored even though the button is not.
                    IButton.OptionTypeId = createDefaultSubset().Id.ToString();
                    IButton.Order = 1;
                    IButton.ProcessType = CLS_ButtonInfo.eType.MinetraOption;

                    icon_path = GetResourceIcon_Path("BtnVerRPT");

                    if (!string.IsNullOrEmpty(icon_path))
                    {
                        if (System.IO.File.Exists(icon_path))
                        {
                            IButton.IconPath = icon_path;
                            resultado = objBoton.Save(IButton);
                            objBoton.UploadIconImageFile(resultado, icon_path, gUsuario.Iniciales);
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Add Facturas Proveedor Button al integrador/detalle seleccionado
        /// </summary>
        /// <returns>Button added</returns>
        public bool addButon2IntegradorDetalle(int IntegradorId)
        {
            // Same as addButon2Integrador except for the section "IntegradorDetalle". Because the
            // section is part of the FindBy key, one integrator can hold both buttons under the
            // same prompt.
            string icon_path = "";
            int resultado = 0;

            if (IntegradorId > 0)
            {

                CLS_Button objBoton = new CLS_Button();
                //Add primer boton Ver Facturas
                CLS_ButtonInfo IButton = new CLS_ButtonInfo() { IdConfiguracion = IntegradorId, ProgramName = "Integrador", ProgramSectionName = "IntegradorDetalle", Prompt = "SAT Facturas X Proveedor" };
                List<CLS_ButtonInfo> lBotones = objBoton.FindBy(IButton);
                if (lBotones == null || !(lBotones.Count > 0))
                {
                    IButton.IdConfiguracion = IntegradorId;
                    IButton.ProgramName = "Integrador";
                    IButton.ProgramSectionName = "IntegradorDetalle";
                    IButton.Prompt = "SAT Facturas X Proveedor";
                    IButton.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Subset;
                    IButton.Description = "Mediante esta opción usted podrá visualizar los comprobantes de su proveedor.";
                    IButton.MinetraParameters = "FILTER_PARM01=&RFC";
                    IButton.OptionTypeId = createDefaultSubset().Id.ToString();
                    IButton.Order = 1;
                    IButton.ProcessType = CLS_ButtonInfo.eType.MinetraOption;

                    icon_path = GetResourceIcon_Path("BtnVerRPT");

                    if (!string.IsNullOrEmpty(icon_path))
                    {
                        if (System.IO.File.Exists(icon_path))
                        {
                            IButton.IconPath = icon_path;
                            resultado = objBoton.Save(IButton);
                            objBoton.UploadIconImageFile(resultado, icon_path, gUsuario.Iniciales);
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Obtiene el recurso de imagen especificado, mediante el parametro boton.
        /// </summary>
        /// <param name="btn"></param>
        /// <returns></returns>
        private string GetResourceIcon_Path(string btn)
        {
            // Builds the folder "CXCTmp" under the application's startup path, with a file name of
            // btn, an underscore, the local time as 14 digits down to the second, and ".PNG".
            try
            {
                string _rootPath = System.IO.Path.Combine(Application.StartupPath, "CXCTmp");

                // Two calls for the same btn within one second get the same name, and the second
                // write replaces the first file.
                string _tempFileName = string.Format("{0}_{1}.PNG", btn, DateTime.Now.ToString("yyyyMMddHHmmss"));

                string _fileTemp = System.IO.Path.Combine(_rootPath, _tempFileName);

                // The folder is created on first use so the image save below has a place to write.
                if (!System.IO.Directory.Exists(_rootPath))
                {
                    System.IO.Directory.CreateDirectory(_rootPath);
                }
                // Only "BtnVerRPT" and "BtnVerXML" write an image. Any other btn still returns a
                // path where nothing was written, and the callers' File.Exists check then skips
                // the save, unless a file by that name is already there.
                switch (btn)
                {
                    case "BtnVerRPT":
                        using (var img = Properties.Resources.Reports_icon) img.Save(_fileTemp);
                        break;
                    case "BtnVerXML":
                        using (var img = Properties.Resources.XML_Data_2) img.Save(_fileTemp);
                        break;
                }
                // The file is left on disk; this method never deletes it.
                return _fileTemp;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Crear/actualizar reporte de productos x Proveedor.
        /// </summary>
        /// <returns>ID del reporte</returns>
        public int getorCreateReportProductosSupplier()
        {
            // Finds the report "GetProductsSupplier" by name; a null result or an Id that is not
            // positive gives a new object. Name, description, type, SQL text and its single
            // question are then set on each call.
            int resultado = 0;
            //Objeto para guardar
            CLS_ReportBAL objRencBAL = new CLS_ReportBAL();
            string ReportName = "GetProductsSupplier";
            CLS_ReportInfo infoReporte = objRencBAL.GetReport(ReportName);
            if (infoReporte == null || !(infoReporte.Id > 0)) infoReporte = new CLS_ReportInfo();

            infoReporte.Name = ReportName;
            infoReporte.Description = "Productos solicitados al proveedor.";
            infoReporte.ReportType = CLS_ReportInfo.eReportType.SQLQuery;

            // The SQL is taken as it is from the embedded resource, with no placeholder replaced,
            // unlike the invoice report.
            infoReporte.SQLStatement =
                           Properties.Resources.GetProductsSupplier;

            //Preguntas
            List<CLS_ReportQuestionInfo> lQuestions = new List<CLS_ReportQuestionInfo>();
            // The one question: a required text value @RFC compared with "=".
            CLS_ReportQuestionInfo question = new CLS_ReportQuestionInfo();
            question.FilterName = "@RFC";
            question.FilterPrompt = "RFC";
            question.FieldType = "TEXTO";
            question.CompareOperator = "=";
            question.Obligatorio = true;
            lQuestions.Add(question);

            // Saving depends on ActualizarPorChk. When it is false, an existing report keeps its
            // stored SQL and questions and its Id is returned; a new report is not stored and the
            // method returns 0.
            if (infoReporte.ActualizarPorChk) resultado = objRencBAL.Save(infoReporte, lQuestions);
            // A positive Id on the object wins over Save's return; otherwise Save's return, or 0,
            // stands.
            if (infoReporte != null && infoReporte.Id > 0) resultado = infoReporte.Id;

            return resultado;
        }


        /// <summary>
        /// Crea el Subconjunto eProductSupplier
        /// </summary>
        /// <returns>Subset creado configuration</returns>
        public CLS_SubsetInfo getOrCreateProductSupplierSubset()
        {
            // Same shape as createDefaultSubset, under the code "eProductSupplier" and with the
            // products report as source. It also sets AllowDelete but not ReadOnly or MultiSelect,
            // which keep their loaded or default values. A report id of 0 goes in as SourceId
            // unchanged.
            CLS_SubSet oClase = new CLS_SubSet();
            CLS_SubsetInfo infoConjunto = oClase.GetSubSetConfiguration("eProductSupplier");
            if (infoConjunto == null) infoConjunto = new CLS_SubsetInfo();
            infoConjunto.AllowDelete = false;
            infoConjunto.AllowEdit = false;
            infoConjunto.AllowNew = false;
            infoConjunto.Code = "eProductSupplier";
            infoConjunto.Title = "Productos por proveeedor.";
            infoConjunto.SourceType = CLS_SubsetInfo.eSubSetSourceType.Query;
            infoConjunto.SourceId = getorCreateReportProductosSupplier();
            infoConjunto.DisplayEmailButton = false;
            infoConjunto.DisplayExcelButton = true;
            infoConjunto.DisplayPreviewButton = false;
            infoConjunto.Id = oClase.Save(infoConjunto);

            return infoConjunto;

        }

        /// <summary>
        /// Crear/actualizar filtro estándar
        /// </summary>
        /// <returns>ID del filtro</returns>
        public int getOrCreateProductSuppliertFilter()
        {
            // Uses the same description "Facturas por Proveedor", detail and selection as
            // getOrCreateDefaultFilter, so both methods match the same stored filter: whichever
            // runs first creates it, and the other returns its FilterId.
            int result = 0;

            CLS_Template plantilla = new CLS_Template(new CLS_gMaestraSAT_DAL().BookName);
            if (plantilla != null && plantilla.Id > 0)
            {
                string Description = "Facturas por Proveedor";
                CLS_TemplateFilters filtro = new CLS_TemplateFilters() { TemplateId = plantilla.Id, FilterDescription = Description };
                List<CLS_TemplateFilters> existentes = CLS_TemplateFilters.FindBy(filtro);
                if (existentes == null || existentes.Count <= 0)
                {
                    if (filtro.FilterCollection == null) filtro.FilterCollection = new List<CLS_TemplateFilters_Detail>();

                    filtro.FilterCollection.Add(new CLS_TemplateFilters_Detail() { Ask = true, FieldBookType = "TEXTO", FieldDescription = "RFC Proveedor", FieldName = "RFCEmisorSAT", Obligatorio = true, Operator = "=", SectionType = "E", VariableName = "@RFC" });
                    filtro.FilterSelection = string.Format("[{0}] = 0 AND [{1}] = 'Proveedores' AND [{2}] = @RFC", "CanceladoSAT", "OrigenSAT", "RFCEmisorSAT");
                    filtro.ModifiedQuery = true;
                    result = filtro.Save();
                }
                else
                {
                    result = existentes[0].FilterId;
                }
            }
            else
            {
                throw new Exception(string.Format("No fue posible encontra la plantilla del book {0}", "gMaestra"));
            }

            return result;
        }


        /// <summary>
        /// Main-section button for products. Its prompt differs from the invoice button's, so both
        /// pass their own FindBy check and can sit in the same integrator. The products subset is
        /// built only when this button is missing.
        /// </summary>
        public bool addProductsSupplierButon2Integrador(int IntegradorId)
        {
            string icon_path = "";
            int resultado = 0;

            if (IntegradorId > 0)
            {

                CLS_Button objBoton = new CLS_Button();
                //Add primer boton Ver Productos
                CLS_ButtonInfo IButton = new CLS_ButtonInfo() { IdConfiguracion = IntegradorId, ProgramName = "Integrador", ProgramSectionName = "IntegradorPrincipal", Prompt = "SAT Productos X Proveedor" };
                List<CLS_ButtonInfo> lBotones = objBoton.FindBy(IButton);
                if (lBotones == null || !(lBotones.Count > 0))
                {
                    IButton.IdConfiguracion = IntegradorId;
                    IButton.ProgramName = "Integrador";
                    IButton.ProgramSectionName = "IntegradorPrincipal";
                    IButton.Prompt = "SAT Productos X Proveedor";
                    IButton.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Subset;
                    IButton.Description = "Mediante esta opción usted podrá visualizar los productos de su proveedor.";
                    IButton.MinetraParameters = "FILTER_PARM01=&RFC";
                    IButton.OptionTypeId = getOrCreateProductSupplierSubset().Id.ToString();
                    IButton.Order = 1;
                    IButton.ProcessType = CLS_ButtonInfo.eType.MinetraOption;

                    icon_path = GetResourceIcon_Path("BtnVerRPT");

                    if (!string.IsNullOrEmpty(icon_path))
                    {
                        if (System.IO.File.Exists(icon_path))
                        {
                            IButton.IconPath = icon_path;
                            resultado = objBoton.Save(IButton);
                            objBoton.UploadIconImageFile(resultado, icon_path, gUsuario.Iniciales);
                        }
                    }
                }
            }
            return true;

        }
        /// <summary>
        /// Detail-section twin of the method above; only ProgramSectionName differs in both the
        /// search key and the saved button.
        /// </summary>
        public bool addProductsSupplierButon2IntegradorDetalle(int IntegradorId)
        {
            string icon_path = "";
            int resultado = 0;

            if (IntegradorId > 0)
            {
                CLS_Button objBoton = new CLS_Button();
                //Add primer boton Ver Productos
                CLS_ButtonInfo IButton = new CLS_ButtonInfo() { IdConfiguracion = IntegradorId, ProgramName = "Integrador", ProgramSectionName = "IntegradorDetalle", Prompt = "SAT Productos X Proveedor" };
                List<CLS_ButtonInfo> lBotones = objBoton.FindBy(IButton);
                if (lBotones == null || !(lBotones.Count > 0))
                {
                    IButton.IdConfiguracion = IntegradorId;
                    IButton.ProgramName = "Integrador";
                    IButton.ProgramSectionName = "IntegradorDetalle";
                    IButton.Prompt = "SAT Productos X Proveedor";
                    IButton.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Subset;
                    IButton.Description = "Mediante esta opción usted podrá visualizar los productos de su proveedor.";
                    IButton.MinetraParameters = "FILTER_PARM01=&RFC";
                    IButton.OptionTypeId = getOrCreateProductSupplierSubset().Id.ToString();
                    IButton.Order = 1;
                    IButton.ProcessType = CLS_ButtonInfo.eType.MinetraOption;

                    icon_path = GetResourceIcon_Path("BtnVerRPT");

                    if (!string.IsNullOrEmpty(icon_path))
                    {
                        if (System.IO.File.Exists(icon_path))
                        {
                            IButton.IconPath = icon_path;
                            resultado = objBoton.Save(IButton);
                            objBoton.UploadIconImageFile(resultado, icon_path, gUsuario.Iniciales);
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Finds the report "eFacturasSupplier", fills it like the products report and, unlike that
        /// one, saves it on every call regardless of ActualizarPorChk.
        /// </summary>
        public int getorCreateReportFacturasSupplier()

        {
            int resultado = 0;
            //Objeto para guardar
            CLS_ReportBAL objRencBAL = new CLS_ReportBAL();
            string ReportName = "eFacturasSupplier";
            CLS_ReportInfo infoReporte = objRencBAL.GetReport(ReportName);
            CLS_MAESTRA objBook = new CLS_MAESTRA();
            // The header table name is looked up on every call, even when the report already
            // exists, because the SQL text is rebuilt each time.
            string TableHead = objBook.GetHeaderTableName("gComprobanteSATENC");
            if (infoReporte == null || !(infoReporte.Id > 0)) infoReporte = new CLS_ReportInfo();

            infoReporte.Name = ReportName;
            infoReporte.Description ="Obtiene las facturas del proveedor seleccionado.";
            infoReporte.ReportType = CLS_ReportInfo.eReportType.SQLQuery;

            // Replace swaps every "@COMPROBANTEENC" in the resource SQL for the table name; if
            // TableHead were null, .NET's Replace would simply remove those tokens.
            infoReporte.SQLStatement = Properties.Resources.GetFacturasSupplier.Replace("@COMPROBANTEENC", TableHead);

            //Preguntas
            List<CLS_ReportQuestionInfo> lQuestions = new List<CLS_ReportQuestionInfo>();
            CLS_ReportQuestionInfo question = new CLS_ReportQuestionInfo();
            question.FilterName = "@RFC";
            question.FilterPrompt = "RFC";
            question.FieldType = "TEXTO";
            question.CompareOperator = "=";
            question.Obligatorio = true;
            lQuestions.Add(question);

            resultado = objRencBAL.Save(infoReporte, lQuestions);
            // A positive Id on the object is returned first; otherwise Save's return value is
            // returned.
            if (infoReporte != null && infoReporte.Id > 0) return infoReporte.Id;
            return resultado;
        }
    }
}
