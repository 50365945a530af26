/*
 * Registers the application's built-in dashboards in the dashboard catalogue, fills in their
 * layout and filter questions, and attaches the buttons that launch viewers or other dashboards
 * from them. Each GetOrCreate dashboard method follows one pattern. It looks the dashboard up by
 * its fixed name, reuses or replaces the record, loads the layout text from an embedded resource,
 * renames data-source names inside it with string replacements, saves, and then adds button
 * processes using the resulting id. Every button built here goes through
 * GetOrCreateProcessIntoDashboard, or through the same-named CLS_Dashboards_DAL method, where
 * Minetra fields, credential placeholders and an icon file are added. GetDecryptData and
 * GetDashVersion read the resource text, and GetResourceIcon_Path writes button icons to disk.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    // these names stand in two of the referenced namespaces: the one this file means
    using CLS_HELP = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_HELP;

    using Colectas.CFDConsultaSAT.Entities;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
    using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
    using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Infrastructure.Funciones;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Funciones;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
    using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
    using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
    using LORVAVEX.EVRERA;
    using LORVAVEX.EVRERA.BusinessLayer;
    using static LORVAVEX.EVRERA.GLOBAL;
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Text.RegularExpressions;
    using System.Windows.Forms;

    /// <summary>
    /// Needs no setup beyond construction; each public method builds its own business or data
    /// objects per call, and the only shared state is the launcher path and the CLS_DashboardsBAL
    /// instance created in the constructor.
    /// </summary>
    public class CLS_DashboardDefaultBAL
    {
        #region CONSTANTES
        /// <summary>
        /// Each dashboard name constant is used both as the lookup key passed to GetId and as the
        /// Name written back, so changing one makes the next run create a separate dashboard
        /// instead of updating the old one.
        /// </summary>
        public const string EmpresaVsSATAnual = "eDash_EmpresaVsSATAnual";

        /// <summary>
        /// Chosen by GetOrCreateDashCFDIParcialidades from its origin argument, with Clientes
        /// mapped to the Ingreso name and Proveedores to the Egreso name.
        /// </summary>
        public const string DashboardCFDIParcialidadIngreso = "Dashboard_AN_CFDI_Parcialidades_Ingreso";
        public const string DashboardCFDIParcialidadEgreso = "Dashboard_AN_CFDI_Parcialidades_Egreso";

        public const string DashboardUsoCFDIGeneral = "Dashboard_AN_Uso_CFDI_General";

        public const string DashboardUsoCFDIIncidencias = "Dashboard_AN_Uso_CFDI_Incidencias";

        public const string DashboardClaveProductoServicio = "Dashboard_AN_ClaveProductoServicio";

        public const string DashboardVisorSATAN = "Dashboard_Visor_Ingreso_SAT_AuditaNet";

        public const string DashboardVisorVersus = "Dashboard_Visor_Ingreso_SAT_Versus";

        public const string DashboardPagosERPvsAN = "eDash_PagosERPvsAuditaNET";

        public const string DashboardVisorVersusMeta = "Dashboard_Visor_Versus_Meta_SAT";

        /// <summary>
        /// The plain pair is used by GetOrCreateDashboardComprasVentas and the 80_20 pair by
        /// GetOrCreateDashboardComprasVentas8020, each selected by CLIENTES or PROVEEDORES.
        /// </summary>
        public const string DashboardClaveProdServCompras = "Dashboard_ClaveProdServ_Compras_General";
        public const string DashboardClaveProdServVentas = "Dashboard_ClaveProdServ_Ventas_General";

        public const string DashboardClaveProdServCompras8020 = "Dashboard_ClaveProdServ_Compras_80_20";
        public const string DashboardClaveProdServVentas8020 = "Dashboard_ClaveProdServ_Ventas_80_20";
        #endregion

        #region PRIVATE
        /// <summary>
        /// Launcher path resolved once in the constructor and written as ExeFullPath on every
        /// DLLExecute button built by the GetOrCreateProcessVer* and ImportPayments methods.
        /// </summary>
        private readonly string AuditaNETWinForm;

        /// <summary>
        /// Initialised before the constructor body runs, so the constructor can already split it.
        /// </summary>
        private readonly string AuditaNET = "AuditaNET.exe";

        /// <summary>
        /// Target of the delegating Create* and SyncPortal methods below.
        /// </summary>
        private CLS_DashboardsBAL DashboardGBAL;
        #endregion

        /// <summary>
        /// Resolving the launcher path here means an exception from GetReferenceVersionDll prevents
        /// the object from being created at all.
        /// </summary>
        public CLS_DashboardDefaultBAL()
        {
            DashboardGBAL = new CLS_DashboardsBAL();
            
            // Splitting "AuditaNET.exe" on '.' and taking element 0 passes "AuditaNET" together
            // with "AuditaNetWinForms" to GetReferenceVersionDll.
            AuditaNETWinForm = 
                new CLS_Funciones().GetReferenceVersionDll(
                    AuditaNET.Split('.')[0], "AuditaNetWinForms");
        }

        /// <summary>
        /// Returns the id of the yearly company-versus-SAT dashboard, saving it only when
        /// UpdateByChk allows. Unlike the other GetOrCreate methods, it attaches no buttons and
        /// does not catch exceptions.
        /// </summary>
        public int GetOrCreateEmpresaVsSATAnual()
        {
            int DashId = 0;
            var odsMaster = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
            var dashbBAL = new CLS_DashboardBAL();
            string dashName = EmpresaVsSATAnual;
            // GetId resolves the name to an id, and GetEntityObject loads that record. A null or
            // non-positive result falls back to a fresh CLS_DashboardInfo, so the fields below
            // fill either an existing record or a new one.
            var info = dashbBAL.GetEntityObject(dashbBAL.GetId(dashName));

            if (info == null || info.Id <= 0)
            {
                info = new CLS_DashboardInfo();
            }

            info.Name = dashName;

            info.Description = "Dashboard Empresa vs SAT Anual";

            info.XMLName = "Dash_EmpresaVsSATAnual.xml";

            // The resource text is stored as it is, without passing through GetDecryptData as the
            // other dashboards' resources do.
            info.XMLContent = Resources.Dash_EmpresaVsSATAnual;

            info.DashboardType = CLS_DashboardInfo.eDashboardType.External;

            // The three required filters are @ANIO as a number, @ORIGEN as text and @INICIALES as
            // a key, each compared with "=". They are only persisted when Save runs.
            var preg = new List<CLS_DashboardQuestionInfo>();

            var pregunta1 = new CLS_DashboardQuestionInfo();
            pregunta1.FilterName = "@ANIO";
            pregunta1.FilterPrompt = "Año";
            pregunta1.FieldType = "NUMERO";
            pregunta1.CompareOperator = "=";
            pregunta1.Obligatorio = true;
            preg.Add(pregunta1);

            var pregunta2 = new CLS_DashboardQuestionInfo();
            pregunta2.FilterName = "@ORIGEN";
            pregunta2.FilterPrompt = "Origen";
            pregunta2.FieldType = "TEXTO";
            pregunta2.CompareOperator = "=";
            pregunta2.Obligatorio = true;
            preg.Add(pregunta2);

            var pregunta3 = new CLS_DashboardQuestionInfo();
            pregunta3.FilterName = "@INICIALES";
            pregunta3.FilterPrompt = "Iniciales";
            pregunta3.FieldType = "CLAVE";
            pregunta3.CompareOperator = "=";
            pregunta3.Obligatorio = true;
            preg.Add(pregunta3);

            // The record's UpdateByChk value decides whether Save runs. When it is false, neither
            // the layout nor the questions set above are written.
            if (info.UpdateByChk)
            {
                DashId = dashbBAL.Save(info, preg);
            }

            // A positive Id on the record takes precedence over Save's return value. DashId stays
            // 0 only when Save was skipped and the record has no positive Id, or when Save itself
            // returned 0.
            if (info.Id > 0)
            {
                DashId = info.Id;
            }

            return DashId;
        }

        public int GetOrCreateDashCFDIParcialidades(string origin)
        {
            try
            {
                int DashId = 0;
                string originAux = null;
                string dashName = null;
                // Both origins read this one resource. The version in the description also comes
                // from it, so both dashboards always report the same version.
                string dashResource = Resources.Dashboard_AN_CFDI_Parcialidades;

                // The match is case-sensitive: "clientes" or "CLIENTES" reach the default branch.
                // The exception thrown there is caught below and rethrown with this method's name.
                switch (origin)
                {
                    case "Clientes":
                        originAux = "Ingreso";
                        dashName = DashboardCFDIParcialidadIngreso;
                        break;
                    case "Proveedores":
                        originAux = "Egreso";
                        dashName = DashboardCFDIParcialidadEgreso;
                        break;
                    default:
                        throw new Exception(string.Format("Origen '{0}' para el Dashboard Invalido", origin));
                }

                var dashbBAL = new CLS_DashboardBAL();
                var info = dashbBAL.GetEntityObject(dashbBAL.GetId(dashName));

                if (info == null || info.Id <= 0)
                {
                    info = new CLS_DashboardInfo();
                }

                // Decrypts the layout when needed, retitles the detail section and points it at
                // the procedure name without _ORG. For example, Clientes turns "DETALLES
                // COMPROBANTES" into "DETALLE DE COMPROBANTES INGRESO".
                info.XMLContent = GetDecryptData(dashResource)
                    .Replace("DETALLES COMPROBANTES", $"DETALLE DE COMPROBANTES {originAux.ToUpper()}")
                    .Replace("RPT_AN_CFDI_PARCIALIDADES_ORG", "RPT_AN_CFDI_PARCIALIDADES");

                info.Name = dashName;
                // For a resource declaring 'v2.1.0', the description starts with "(v2.1.0)".
                // Without a version tag it falls back to "(v1.0.0)".
                info.Description = $"({GetDashVersion(dashResource)}) Dashboard sobre comprobantes, parcialidades y metodos de pago ({origin})";
                info.XMLName = $"{dashName}.xml";

                info.DashboardType = CLS_DashboardInfo.eDashboardType.External;

                if (info.UpdateByChk)
                {
                    // @TIPO and @ORIGEN are read-only with defaults, so users only choose the two
                    // dates. @ORIGEN gets the upper-cased origin, such as "CLIENTES".
                    DashId = dashbBAL.Save(info, new List<CLS_DashboardQuestionInfo>
                    {
                        new CLS_DashboardQuestionInfo { Obligatorio = true, DefaultValue = "Ingreso", FilterPrompt = "TIPO: ", FilterName = "@TIPO", FieldType = "TEXTO", CompareOperator = "Igual a", SoloLectura = true },
                        new CLS_DashboardQuestionInfo { Obligatorio = true, FilterPrompt = "FECHA INICIAL: ", FilterName = "@FHA_INIT", FieldType = "FECHA", CompareOperator = "Igual a", SoloLectura = false },
                        new CLS_DashboardQuestionInfo { Obligatorio = true, FilterPrompt = "FECHA FINAL: ", FilterName = "@FHA_END", FieldType = "FECHA", CompareOperator = "Igual a", SoloLectura = false },
                        new CLS_DashboardQuestionInfo { Obligatorio = true, DefaultValue = origin.ToUpperInvariant(), FilterPrompt = "ORIGEN: ", FilterName = "@ORIGEN", FieldType = "TEXTO", CompareOperator = "Igual a", SoloLectura = true }
                    });
                }

                if (info.Id > 0)
                {
                    DashId = info.Id;
                }

                // The buttons are created after the id is settled, using XML at position 0 and PDF
                // at position 1. They are attached to whatever DashId holds, including 0.
                GetOrCreateProcessVerXML(DashId, 0);
                GetOrCreateProcessVerPDF(DashId, 1);

                return DashId;
            }
            catch (Exception exc)
            {
                // Only the failing method's name and the message text go into the new exception;
                // the original exception object is not attached as its inner exception.
                throw new Exception($"{exc.TargetSite.Name}: {exc.Message}");
            }
        }

        public int GetOrCreateDashUsoCFDI(string dashType)
        {
            try
            {
                int DashId = 0;
                string dashboard = null;
                string resourceCode = null;

                switch (dashType)
                {
                    case "1":
                        dashboard = DashboardUsoCFDIGeneral;
                        resourceCode = Resources.Dashboard_AN_Uso_CFDI_General;
                        break;

                    case "2":
                        dashboard = DashboardUsoCFDIIncidencias;
                        resourceCode = Resources.Dashboard_AN_Uso_CFDI_Incidencias;
                        break;

                    default:
                        throw new Exception(string.Format("Tipo '{0}' de Dashboard Invalido", dashType));
                }

                var dashbBAL = new CLS_DashboardBAL();
                var info = dashbBAL.GetEntityObject(dashbBAL.GetId(dashboard));

                if (info == null || info.Id <= 0)
                {
                    info = new CLS_DashboardInfo();
                }

                info.Name = dashboard;
                // The description records the mode, for example "... con Procedure Modo 2", next
                // to the version read from the same resource.
                info.Description = $"({GetDashVersion(resourceCode)}) Dashboard de Uso de CFDI con Procedure Modo {dashType}";
                info.XMLName = $"{dashboard}.xml";
                // Only the procedure name ending in _ORG is renamed. Any other text in the layout
                // is left unchanged.
                info.XMLContent = GetDecryptData(resourceCode).Replace("RPT_AN_USO_CFDI_COMMON_ORG", "RPT_AN_USO_CFDI_COMMON".ToUpper());
                info.DashboardType = CLS_DashboardInfo.eDashboardType.External;

                if (info.UpdateByChk)
                {
                    // @ORIGEN defaults to "Proveedores" but stays editable and is tied to a help
                    // list. @MI_REGIMEN is the only optional question, and @MODO is fixed to the
                    // selected mode.
                    DashId = dashbBAL.Save(info, new List<CLS_DashboardQuestionInfo>
                    {
                        new CLS_DashboardQuestionInfo { Obligatorio = true, DefaultValue = "Proveedores", FilterPrompt = "ORIGEN: ", FilterName = "@ORIGEN", FieldType = "TEXTO", CompareOperator = "Igual a", HelpId = new CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina") },
                        new CLS_DashboardQuestionInfo { Obligatorio = true, FilterPrompt = "FECHA INICIAL: ", FilterName = "@FHA_INIT", FieldType = "FECHA", CompareOperator = "Igual a", SoloLectura = false },
                        new CLS_DashboardQuestionInfo { Obligatorio = true, FilterPrompt = "FECHA FINAL: ", FilterName = "@FHA_END", FieldType = "FECHA", CompareOperator = "Igual a", SoloLectura = false },
                        new CLS_DashboardQuestionInfo { Obligatorio = false, FilterPrompt = "REGIMEN FISCAL: ", FilterName = "@MI_REGIMEN", FieldType = "TEXTO", CompareOperator = "Igual a", SoloLectura = true },
                        new CLS_DashboardQuestionInfo { Obligatorio = true, DefaultValue = dashType, FilterPrompt = "MODO: ", FilterName = "@MODO", FieldType = "NUMERO", CompareOperator = "Igual a", SoloLectura = true }
                    });
                }

                if (info.Id > 0)
                {
                    DashId = info.Id;
                }

                GetOrCreateProcessVerXML(DashId, 0);
                GetOrCreateProcessVerPDF(DashId, 1);

                return DashId;
            }
            catch (Exception exc)
            {
                throw new Exception($"{exc.TargetSite.Name}: {exc.Message}");
            }
        }

        /// <summary>
        /// Builds the income and expense by product or service key dashboard. Its flow matches the
        /// other GetOrCreate methods, but it uses &gt;= and &lt;= comparisons on its date
        /// questions.
        /// </summary>
        public int GetOrCreateIngresosxClaveProductoServicio()
        {
            try
            {
                int DashId = 0;
                string dashboard = DashboardClaveProductoServicio;
                string dashResource = Resources.Dashboard_AN_Clave_Producto_Servicio;

                var dashbBAL = new CLS_DashboardBAL();
                var info = dashbBAL.GetEntityObject(dashbBAL.GetId(dashboard));

                if (info == null || info.Id <= 0)
                {
                    info = new CLS_DashboardInfo();
                }

                info.Name = dashboard;
                info.Description = $"({GetDashVersion(dashResource)}) Dashboard de Ingresos y Egresos con Clave Producto Servicio de los CFDI´s";
                info.XMLName = $"{dashboard}.xml";
                // Renames the resource's RPT_CLAVEPRODUCTOSERVICIO data source to
                // RPT_AN_CLAVEPRODUCTOSERVICIO.
                info.XMLContent = GetDecryptData(dashResource).Replace("RPT_CLAVEPRODUCTOSERVICIO", "RPT_AN_CLAVEPRODUCTOSERVICIO".ToUpper());
                info.DashboardType = CLS_DashboardInfo.eDashboardType.External;

                var Preg = new List<CLS_DashboardQuestionInfo>();

                // One variable is reassigned to a new object before each Add, so the list holds
                // three distinct questions.
                var Pregunta = new CLS_DashboardQuestionInfo
                {
                    FilterName = "@ORIGEN",
                    FilterPrompt = "ORIGEN",
                    FieldType = "TEXTO",
                    CompareOperator = "=",
                    HelpId = new CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina"),
                    Obligatorio = true,
                };
                Preg.Add(Pregunta);

                Pregunta = new CLS_DashboardQuestionInfo
                {
                    FilterName = "@FECHAINICIAL",
                    FilterPrompt = "FECHA INICIAL",
                    FieldType = "FECHA",
                    CompareOperator = ">=",
                    Obligatorio = true,
                };
                Preg.Add(Pregunta);

                Pregunta = new CLS_DashboardQuestionInfo
                {
                    FilterName = "@FECHAFINAL",
                    FilterPrompt = "FECHA FINAL",
                    FieldType = "FECHA",
                    CompareOperator = "<=",
                    Obligatorio = true,
                };
                Preg.Add(Pregunta);

                // As in the other builders, the stored UpdateByChk flag decides whether the layout
                // and questions are saved.
                if (info.UpdateByChk)
                {
                    DashId = dashbBAL.Save(info, Preg);
                }

                if (info.Id > 0)
                {
                    DashId = info.Id;
                }

                GetOrCreateProcessVerXML(DashId, 0);
                GetOrCreateProcessVerPDF(DashId, 1);

                return DashId;
            }
            catch (Exception exc)
            {
                throw new Exception($"{exc.TargetSite.Name}: {exc.Message}");
            }
        }
        
        /// <summary>
        /// Builds the dashboard comparing ERP payments with stored payments. It is the only builder
        /// that forces UpdateByChk, so it saves on every call. Its three buttons use positions 1 to
        /// 3, and its error message carries a fixed method name.
        /// </summary>
        public int GetOrCreateDashboardPagosERPvsAuditaNET()
        {
            try
            {
                int DashId = 0;
                string dashboard = DashboardPagosERPvsAN;
                string dashResource = Resources.Dashboard_ERPvsAuditaNET;
                var dashbBAL = new CLS_DashboardBAL();
                var info = dashbBAL.GetEntityObject(dashbBAL.GetId(dashboard));

                if (info == null || info.Id <= 0)
                {
                    info = new CLS_DashboardInfo();
                }

                info.Name = dashboard;
                info.Description = $"({GetDashVersion(dashResource)}) Dashboard de Pagos ERP vs AuditaNET";
                info.XMLName = "Dashboard_ERPvsAuditaNET.xml";
                // The mixed-case name is first upper-cased. Then every PAGOSERPVSAUDITANET that
                // isn't already preceded by RPT_AN_ gets the prefix, so repeated names aren't
                // doubled. For example, "PagosERPvsAuditaNET" becomes
                // "RPT_AN_PAGOSERPVSAUDITANET", while an existing "RPT_AN_PAGOSERPVSAUDITANET"
                // stays as it is. Finally the generic "SQL Data Source 1" is renamed to the same
                // value.
                info.XMLContent = Regex.Replace(GetDecryptData(dashResource).Replace("PagosERPvsAuditaNET", "PAGOSERPVSAUDITANET"),
                    "(?<!RPT_AN_)PAGOSERPVSAUDITANET", "RPT_AN_PAGOSERPVSAUDITANET".ToUpper())
                    .Replace("SQL Data Source 1", "RPT_AN_PAGOSERPVSAUDITANET".ToUpper());
                info.DashboardType = CLS_DashboardInfo.eDashboardType.External;
                // Setting this flag to true means the Save below always runs and overwrites the
                // stored layout and questions with the current resource.
                info.UpdateByChk = true;

                var preguntas = new List<CLS_DashboardQuestionInfo>();

                var pregunta = new CLS_DashboardQuestionInfo();
                pregunta.FilterName = "@ANIO";
                pregunta.FilterPrompt = "Año";
                pregunta.FieldType = "NUMERO";
                pregunta.CompareOperator = "=";
                pregunta.Obligatorio = true;
                pregunta.HelpId = new CLS_HELP().GetHelpId("AYUDA-Anios");
                preguntas.Add(pregunta);

                pregunta = new CLS_DashboardQuestionInfo();
                pregunta.FilterName = "@MES";
                pregunta.FilterPrompt = "Mes";
                pregunta.FieldType = "NUMERO";
                pregunta.CompareOperator = "=";
                pregunta.Obligatorio = true;
                pregunta.HelpId = new CLS_HELP().GetHelpId("AYUDA-Meses-");
                preguntas.Add(pregunta);

                pregunta = new CLS_DashboardQuestionInfo();
                pregunta.FilterName = "@ORIGEN";
                pregunta.FilterPrompt = "Origen";
                pregunta.FieldType = "TEXTO";
                pregunta.CompareOperator = "=";
                pregunta.Obligatorio = true;
                pregunta.HelpId = new CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina");
                preguntas.Add(pregunta);

                if (info.UpdateByChk)
                {
                    DashId = dashbBAL.Save(info, preguntas);
                }

                if (info.Id > 0)
                {
                    DashId = info.Id;
                }

                // The three buttons show the invoice XML by UUIDSAT, show the payment XML by
                // IDPAGOSAT, and run the import option, in that order.
                GetOrCreateProcessVerXMLFact(DashId, 1);
                GetOrCreateProcessVerXMLERP(DashId, 2);
                GetOrCreateProcessImportPayments(DashId, 3);

                return DashId;
            }
            catch (Exception exc)
            {
                // The message uses a fixed prefix rather than TargetSite, so it names this method
                // even when the failure happened in a callee.
                throw new Exception($"GetOrCreateDashboardPagosERPvsAuditaNET: {exc.Message}");
            }
        }

        /// <summary>
        /// These four methods forward directly to the CLS_DashboardsBAL instance created in the
        /// constructor.
        /// </summary>
        public void CreateGroupDashboardsVisoresSAT()
        {
            DashboardGBAL.CreateGroupDashboardsVisoresSAT();
        }
        public void CreateGroupProcessesDashboardsVisoresSAT()
        {
            DashboardGBAL.CreateGroupProcessesDashboardsVisoresSAT();
        }
        public void CreateGroupDashboardsVisorSAT()
        {
            DashboardGBAL.CreateGroupDashboardsVisorSAT();
        }
        public void CreateGroupProcessesDashboardsVisorSAT()
        {
            DashboardGBAL.CreateGroupProcessesDashboardsVisorSAT();
        }

        /// <summary>
        /// Builds the SAT-versus-metadata viewer through CLS_Dashboards_DAL instead of
        /// CLS_DashboardBAL, then adds one month-detail button for each of the two satellites.
        /// </summary>
        public int GetOrCreateVisorVersusMetadatosSAT()
        {
            try
            {
                var questions = new List<CLS_DashboardQuestionInfo> {
                    new CLS_DashboardQuestionInfo { Obligatorio = true, DefaultValue = "", FilterPrompt = "Tipo: ", FilterName = "@Tipo", FieldType = "TEXTO", CompareOperator = "Igual a", HelpId = new CLS_HELP().GetHelpId("AYUDA-gTipoComprobanteFiltradoIE") },
                    new CLS_DashboardQuestionInfo { Obligatorio = true, DefaultValue = "", FilterPrompt = "Origen: ", FilterName = "@ORIGEN", FieldType = "TEXTO", CompareOperator = "Igual a", HelpId = new CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina") },
                    new CLS_DashboardQuestionInfo { Obligatorio = true, FilterPrompt = "Fecha Inicial: ", FilterName = "@FHA_INIT", FieldType = "FECHA", CompareOperator = "Igual a" },
                    new CLS_DashboardQuestionInfo { Obligatorio = true, FilterPrompt = "Fecha Final: ", FilterName = "@FHA_END", FieldType = "FECHA", CompareOperator = "Igual a" }
                };

                // Decrypts with the data-layer GetDecryptData and points RPT_VISOR_VERSUS at the
                // combined viewer procedure.
                string resource = new CLS_Dashboards_DAL().GetDecryptData(Resources.Dashboard_Visor_Versus_Metadatos)
                    .Replace("RPT_VISOR_VERSUS", "RPT_VISOR_SAT_VS_AUDITANET_GUARDATA".ToUpper());

                // GetOrCreateDefaultDashboard receives the name, the prepared layout, the
                // questions and the description, and returns the id that the buttons below attach
                // to.
                int dashId = new CLS_Dashboards_DAL().GetOrCreateDefaultDashboard(DashboardVisorVersusMeta, resource, questions,
                    "VisoresVersus de Ingreso|Egreso, Clientes|Proveedores similares al del regimen general con metadatos");

                // The buttons sit at positions 0 and 1. The satellite name ends up in each
                // button's code, its prompt and the fifth filter value passed to the detail
                // dashboard.
                GetOrCreateProcessOpenDashDetMonthForVisorVersusMeta(dashId, 0, "AuditaNet");
                GetOrCreateProcessOpenDashDetMonthForVisorVersusMeta(dashId, 1, "Guardata");
                
                return dashId;
            }
            catch (Exception exc)
            {
                throw new Exception($"{exc.TargetSite.Name}: {exc.Message}");
            }
        }

        /// <summary>
        /// OrigenSAT selects between the sales and purchases versions of one shared layout. A null
        /// argument fails at ToUpper and is rethrown with this method's name.
        /// </summary>
        public int GetOrCreateDashboardComprasVentas(string OrigenSAT)
        {
            try
            {
                // Upper-casing first makes "Clientes", "clientes" and "CLIENTES" behave the same
                // in the checks below and in the read-only @ORIGEN default.
                OrigenSAT = OrigenSAT.ToUpper();

                var questions = new List<CLS_DashboardQuestionInfo> {
                    new CLS_DashboardQuestionInfo { Obligatorio = true, SoloLectura = true, DefaultValue = OrigenSAT, FilterPrompt = "Origen: ", FilterName = "@ORIGEN", FieldType = "TEXTO", CompareOperator = "Igual a" },
                    new CLS_DashboardQuestionInfo { Obligatorio = true, FilterPrompt = "Fecha Inicial: ", FilterName = "@FECHA_INICIAL", FieldType = "FECHA", CompareOperator = "Igual a" },
                    new CLS_DashboardQuestionInfo { Obligatorio = true, FilterPrompt = "Fecha Final: ", FilterName = "@FECHA_FINAL", FieldType = "FECHA", CompareOperator = "Igual a" },
                    new CLS_DashboardQuestionInfo { Obligatorio = true, DefaultValue = "No", FilterPrompt = "Usar Descripción SAT: ", FilterName = "@USAR_DESC_SAT", FieldType = "TEXTO", CompareOperator = "Igual a", HelpId = new CLS_HELP().GetHelpId("AYUDA-SioNo") },
                };

                string ComprasVentas = string.Empty;
                string orgnPref = string.Empty;
                // The development procedure name is renamed first, and this new name is what the
                // purchases replacements below have to keep intact.
                string resource = new CLS_Dashboards_DAL()
                    .GetDecryptData(Resources.Dashboard_ClaveProdServ_ComprasVentas)
                    .Replace("RPT_CLAVEPRODSERV_VENTAS_COMPRAS_DEV", "RPT_VENTAS_COMPRAS_CLAVEPRODSERV");

                // Any value other than CLIENTES or PROVEEDORES leaves both the name and the prefix
                // empty and the layout unchanged before it is passed on.
                if (OrigenSAT == "CLIENTES")
                {
                    ComprasVentas = DashboardClaveProdServVentas;
                    orgnPref = "VENTAS";
                }

                if (OrigenSAT == "PROVEEDORES")
                {
                    ComprasVentas = DashboardClaveProdServCompras;
                    orgnPref = "COMPRAS";
                    // The replacements run in order, so the last one undoes part of the first. For
                    // example, "RPT_VENTAS_COMPRAS_CLAVEPRODSERV" becomes
                    // "RPT_COMPRAS_COMPRAS_CLAVEPRODSERV" after the first replacement and is
                    // restored to "RPT_VENTAS_COMPRAS_CLAVEPRODSERV" by the last. The procedure
                    // name therefore stays the same while the visible texts switch to the
                    // purchases side.
                    resource = resource
                        .Replace("VENTAS", "COMPRAS")
                        .Replace("VENDIDOS", "COMPRADOS")
                        .Replace("CLIENTES", "PROVEEDORES")
                        .Replace("Clientes", "Proveedores")
                        .Replace("COMPRAS_COMPRAS", "VENTAS_COMPRAS");
                }

                // The description combines origin and prefix, for example "Dashboard de clave
                // producto servicio de PROVEEDORES | COMPRAS".
                int dashId = new CLS_Dashboards_DAL().GetOrCreateDefaultDashboard(ComprasVentas, resource, questions,
                    $"Dashboard de clave producto servicio de {OrigenSAT} | {orgnPref}");

                return dashId;
            }
            catch (Exception exc)
            {
                throw new Exception($"{exc.TargetSite.Name}: {exc.Message}");
            }
        }

        /// <summary>
        /// Works like GetOrCreateDashboardComprasVentas but uses the 80/20 layout, its own
        /// dashboard names and a shorter list of purchases replacements.
        /// </summary>
        public int GetOrCreateDashboardComprasVentas8020(string OrigenSAT)
        {
            try
            {
                OrigenSAT = OrigenSAT.ToUpper();

                var questions = new List<CLS_DashboardQuestionInfo> {
                    new CLS_DashboardQuestionInfo { Obligatorio = true, SoloLectura = true, DefaultValue = OrigenSAT, FilterPrompt = "Origen: ", FilterName = "@ORIGEN", FieldType = "TEXTO", CompareOperator = "Igual a" },
                    new CLS_DashboardQuestionInfo { Obligatorio = true, FilterPrompt = "Fecha Inicial: ", FilterName = "@FECHA_INICIAL", FieldType = "FECHA", CompareOperator = "Igual a" },
                    new CLS_DashboardQuestionInfo { Obligatorio = true, FilterPrompt = "Fecha Final: ", FilterName = "@FECHA_FINAL", FieldType = "FECHA", CompareOperator = "Igual a" },
                    new CLS_DashboardQuestionInfo { Obligatorio = true, DefaultValue = "No", FilterPrompt = "Usar Descripción SAT: ", FilterName = "@USAR_DESC_SAT", FieldType = "TEXTO", CompareOperator = "Igual a", HelpId = new CLS_HELP().GetHelpId("AYUDA-SioNo") },
                };

                string ComprasVentas = string.Empty, orgnPref = string.Empty;
                // The three summary procedures are renamed to their *_80_20 names, all of which
                // contain VENTAS_COMPRAS and so are shared by both sides.
                string resource = new CLS_Dashboards_DAL().GetDecryptData(Resources.Dashboard_ClaveProdServ_ComprasVentas_80_20)
                    .Replace("RPT_CLAVEPRODSERV_SUMMARY_RAZONES", "RPT_VENTAS_COMPRAS_SUMMARY_RFC_80_20")
                    .Replace("RPT_CLAVEPRODSERV_SUMMARY_ESTADOS", "RPT_VENTAS_COMPRAS_SUMMARY_ESTADOS_80_20")
                    .Replace("RPT_CLAVEPRODSERV_SUMMARY_DESCRIPCIONES", "RPT_VENTAS_COMPRAS_SUMMARY_DESCRIPCION_80_20");

                if (OrigenSAT == "CLIENTES")
                {
                    ComprasVentas = DashboardClaveProdServVentas8020;
                    orgnPref = "VENTAS";
                }

                if (OrigenSAT == "PROVEEDORES")
                {
                    ComprasVentas = DashboardClaveProdServCompras8020;
                    orgnPref = "COMPRAS";
                    // Only CLIENTES and VENDIDOS are swapped here, with no VENTAS replacement, so
                    // the 80_20 procedure names above stay untouched.
                    resource = resource
                        .Replace("CLIENTES", "PROVEEDORES")
                        .Replace("VENDIDOS", "COMPRADOS");
                }

                int dashId = new CLS_Dashboards_DAL().GetOrCreateDefaultDashboard(ComprasVentas, resource, questions,
                    $"Dashboard de {OrigenSAT} | {orgnPref} 80/20");

                return dashId;
            }
            catch (Exception exc)
            {
                throw new Exception($"{exc.TargetSite.Name}: {exc.Message}");
            }
        }

        /// <summary>
        /// Forwards to the general-regime SAT sync button builder, always with the fixed code
        /// "ANRM".
        /// </summary>
        public int GetOrCreateProcessSyncPortalSAT(int dashboardId, short position)
        {
            return DashboardGBAL.GetOrCreateProcessSyncPortalSATVisorRegimenGeneral(dashboardId, position, "ANRM");
        }

        /// <summary>
        /// The code, the parameters and the launcher path passed in here are completed later by
        /// GetOrCreateProcessIntoDashboard. Because it appends the dashboard id to the code, the
        /// same button on two dashboards gets two codes.
        /// </summary>
        public int GetOrCreateProcessVerXML(int dashboardId, short position)
        {
            var dataInfo = new CLS_ButtonInfo
            {
                IdConfiguracion = dashboardId,
                Code = "VERXMLDASH",
                Prompt = "Ver XML",
                Description = "Permite visualizar la factura en formato XML",
                ProcessType = CLS_ButtonInfo.eType.DLLExecute,
                ExeFullPath = AuditaNETWinForm,
                ExeParameters = "VERXML &UUID",
                Order = position
            };

            // The icon key is matched without regard to case in GetResourceIcon_Path, so
            // "BtnVerXML2" selects the BTNVERXML2 image.
            return GetOrCreateProcessIntoDashboard("BtnVerXML2", dataInfo);
        }

        public int GetOrCreateProcessVerPDF(int dashboardId, short position)
        {
            var dataInfo = new CLS_ButtonInfo
            {
                IdConfiguracion = dashboardId,
                Code = "VERPDFDASH",
                Prompt = "Ver PDF",
                Description = "Permite visualizar la factura en formato PDF",
                ProcessType = CLS_ButtonInfo.eType.DLLExecute,
                ExeFullPath = AuditaNETWinForm,
                ExeParameters = "VERPDF &UUID",
                Order = position
            };

            return GetOrCreateProcessIntoDashboard("BtnVerPDF2", dataInfo);
        }

        /// <summary>
        /// Shares the BtnVerXML2 icon with the other XML buttons, but looks the invoice up through
        /// &amp;UUIDSAT instead of &amp;UUID.
        /// </summary>
        public int GetOrCreateProcessVerXMLFact(int dashboardId, short position)
        {
            var dataInfo = new CLS_ButtonInfo
            {
                IdConfiguracion = dashboardId,
                Code = "VERXMLFACTDASH",
                Prompt = "Ver XML Factura",
                Description = "Ver XML de la Factura correspondiente al Pago ERP",
                ProcessType = CLS_ButtonInfo.eType.DLLExecute,
                ExeFullPath = AuditaNETWinForm,
                ExeParameters = "VERXML &UUIDSAT",
                Order = position
            };

            return GetOrCreateProcessIntoDashboard("BtnVerXML2", dataInfo);
        }

        /// <summary>
        /// Opens the payment XML by &amp;IDPAGOSAT. Its prompt, "Ver XML REP", is part of the key
        /// that GetOrCreateProcessIntoDashboard uses to find an existing button.
        /// </summary>
        public int GetOrCreateProcessVerXMLERP(int dashboardId, short position)
        {
            var dataInfo = new CLS_ButtonInfo
            {
                IdConfiguracion = dashboardId,
                Code = "VERPDFERPDASH",
                Prompt = "Ver XML REP",
                Description = "Ver XML del REP correspondiente al Pago ERP",
                ProcessType = CLS_ButtonInfo.eType.DLLExecute,
                ExeFullPath = AuditaNETWinForm,
                ExeParameters = "VERXMLPAGOS &IDPAGOSAT",
                Order = position
            };

            return GetOrCreateProcessIntoDashboard("BtnVerXML2", dataInfo);
        }

        /// <summary>
        /// "ANDC" is passed alone, so after the prefix added later the launcher receives "&amp;USR
        /// &amp;PASS ANDC".
        /// </summary>
        public int GetOrCreateProcessImportPayments(int dashboardId, short position)
        {
            var dataInfo = new CLS_ButtonInfo
            {
                IdConfiguracion = dashboardId,
                Code = "IMPAYDASH",
                Prompt = "Importar Pagos",
                Description = "Importar Layouts de Pagos ERP",
                ProcessType = CLS_ButtonInfo.eType.DLLExecute,
                ExeFullPath = AuditaNETWinForm,
                ExeParameters = "ANDC",
                Order = position
            };

            return GetOrCreateProcessIntoDashboard("BtnImportBox", dataInfo);
        }

        /// <summary>
        /// Adds a button that opens the monthly detail dashboard in Minetra rather than running the
        /// launcher. It is built with the data-layer GetOrCreateProcessIntoDashboard and the "CFDI"
        /// icon key, not with this class's method.
        /// </summary>
        public int GetOrCreateProcessOpenDashDetMonthForVisorVersusMeta(int dashboardId, short position, string sateliteCodeName)
        {
            // The variable holds the catalogue id of the monthly detail dashboard, resolved by
            // name. It is passed on as the option type id that the button opens.
            var helpId = new CLS_DashboardBAL().GetId("Dashboard_Visor_General_SAT_Det_Mensual");

            // For sateliteCodeName "Guardata", the button gets code "OPENMONTHGuardataMETA" and
            // prompt "Ver Comprobantes GUARDATA". Its parameters map &TIPO, &ORIGEN, &ANIO and
            // &MESFACTSORT to FILTER_RESP01 through FILTER_RESP04 and set FILTER_RESP05 to
            // "Guardata".
            return new CLS_Dashboards_DAL()
                .GetOrCreateProcessIntoDashboard(
                    "CFDI",
                    new CLS_ButtonInfo
                    {
                        IdConfiguracion = dashboardId,
                        Code = "OPENMONTH" + sateliteCodeName + "META",
                        Prompt = "Ver Comprobantes " + sateliteCodeName.ToUpperInvariant(),
                        Description = "Visualiza los comprobantes que componen el módulo",
                        ProcessType = CLS_ButtonInfo.eType.Minetra,
                        MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.DASHBOARD,
                        OptionTypeId = helpId.ToString(),
                        MinetraParameters = "FILTER_RESP01=&TIPO;FILTER_RESP02=&ORIGEN;FILTER_RESP03=&ANIO;FILTER_RESP04=&MESFACTSORT;FILTER_RESP05=" + sateliteCodeName,
                        Order = position,
                    });
        }

        /// <summary>
        /// Reads the version tag from a dashboard resource and returns it without quotes, or
        /// "v1.0.0" when the tag is missing.
        /// </summary>
        public string GetDashVersion(string Resource)
        {
            // The match is the whole attribute pair. Splitting on '=' and keeping the last piece
            // leaves the quoted expression, for example "'v2.1.0'" including its outer double
            // quotes. When there is no match, Value is empty and the split yields an empty string.
            var version = Regex.Match(
                GetDecryptData(Resource),
                "Name=\"VERSION_DASH\"\\sExpression=\"'[vV]\\d{1,}.\\d{1,}.\\d{1,}'\"",
                RegexOptions.Singleline
                ).Value.Split('=').Last();

            // An empty or quote-less result means no version was found, so the default is
            // returned.
            if (!version.Contains("'")) return "v1.0.0";
            // Drops two characters from each end. For the 10-character string "'v2.1.0'" this is
            // Substring(2, 6), which gives v2.1.0.
            return version.Substring(2, version.Length - 4);
        }

        /// <summary>
        /// Returns text that the IsBase64String extension rejects unchanged, and passes anything
        /// else to CLS_Encryption.AES256_Decrypt. This lets plain and encrypted resources be used
        /// in the same way.
        /// </summary>
        public string GetDecryptData(string Resource)
        {
            if (!Resource.IsBase64String()) return Resource;
            return CLS_Encryption.AES256_Decrypt(Resource);
        }

        /// <summary>
        /// Returns a path relative to the working directory for a button's icon. It reuses prevPath
        /// when that file still exists and otherwise writes a new PNG from the embedded resources.
        /// </summary>
        public string GetResourceIcon_Path(string btnName, string prevPath = null)
        {
            string relativePath;
            try
            {
                // An existing icon is reused only if its file is still present under
                // Environment.CurrentDirectory. A null or empty prevPath, or a missing file, leads
                // to a new file.
                if (!string.IsNullOrEmpty(prevPath) && File.Exists(Path.Combine(Environment.CurrentDirectory, prevPath)))
                {
                    return prevPath;
                }

                // The folder is created on demand, so the first icon written on a machine also
                // creates AN_Icons.
                string subFolder = Path.Combine(Environment.CurrentDirectory, "AN_Icons");

                if (!Directory.Exists(subFolder))
                {
                    Directory.CreateDirectory(subFolder);
                }

                // The 14-digit timestamp in yyyyMMddHHmmss format gives each new file its own
                // name, so older icon files are left in place.
                string fname = btnName + "_" + DateTime.Now.ToString("yyyyMMddHHmmss") + ".png";
                string fullPath = Path.Combine(subFolder, fname);

                // Keys are compared in upper case. Any name not listed reaches the default branch,
                // and that exception is rewrapped by the catch below.
                switch (btnName.ToUpper())
                {
                    case "BTNVERRPT":
                        using (var icon = Resources.simple_report) { icon.Save(fullPath); }
                        break;
                    case "BTNVERXML":
                        using (var icon = Resources.simple_xml) { icon.Save(fullPath); }
                        break;
                    case "BTNVERPDF":
                        using (var icon = Resources.simple_pdf) { icon.Save(fullPath); }
                        break;
                    case "BTNSYNCSAT":
                        using (var icon = Resources.ImportacionDescarga) { icon.Save(fullPath); }
                        break;
                    case "BTNEXCEL":
                        using (var icon = Resources.simple_excel) { icon.Save(fullPath); }
                        break;
                    case "BTNVERXML2":
                        using (var icon = Resources.xml) { icon.Save(fullPath); }
                        break;
                    case "BTNVERPDF2":
                        using (var icon = Resources.pdf_v) { icon.Save(fullPath); }
                        break;
                    case "BTNSYNCSAT2":
                        using (var icon = Resources.sync) { icon.Save(fullPath); }
                        break;
                    case "BTNEXCEL2":
                        using (var icon = Resources.sheets) { icon.Save(fullPath); }
                        break;
                    case "BTNEXCEL3":
                        using (var icon = Resources.excel_sheet) { icon.Save(fullPath); }
                        break;
                    case "BTNIMPORTBOX":
                        using (var icon = Resources.import_box) { icon.Save(fullPath); }
                        break;
                    default:
                        throw new Exception($"Opción {btnName} no existe como icono asignable dentro de los recursos");
                }

                // The returned path is relative, AN_Icons plus the platform separator plus the
                // file name, and it is what gets stored in the button's IconPath.
                relativePath = $@"AN_Icons{Path.DirectorySeparatorChar}{fname}";
            }
            catch (Exception exc)
            {
                // Wrapping adds the module and method where the failure happened, for example a
                // missing resource or a file system error during Save.
                throw new Exception($"Error en {exc.TargetSite.Module}/{exc.TargetSite.Name}: {exc.Message}");
            }

            return relativePath;
        }

        /// <summary>
        /// Creates or updates a Minetra dashboard button. An existing button is found by dashboard
        /// id, Prompt, program name and section name. Changing a Prompt therefore creates a new
        /// button, and the old one stays.
        /// </summary>
        public int GetOrCreateProcessIntoDashboard(string iconName, CLS_ButtonInfo dataInfo)
        {
            try
            {
                int result = 0;
                // This instance is used for Save and the icon upload. The lookup below uses a
                // separate CLS_Button.
                var buttonBal = new CLS_Button();

                // Set before the lookup because both values are part of the search key.
                dataInfo.ProgramName = "Minetra";
                dataInfo.ProgramSectionName = "Dashboard";

                // FindBy receives a filter object holding only the four key fields, so differences
                // in code, description or parameters do not prevent a match.
                var checkConfiguration = new CLS_Button().FindBy(new CLS_ButtonInfo()
                {
                    IdConfiguracion = dataInfo.IdConfiguracion,
                    Prompt = dataInfo.Prompt,
                    ProgramName = dataInfo.ProgramName,
                    ProgramSectionName = dataInfo.ProgramSectionName
                });

                CLS_ButtonInfo info = null;

                if (checkConfiguration == null)
                {
                    info = new CLS_ButtonInfo();
                }

                // From here on info is the caller's own object, so the changes below also show up
                // in dataInfo. Passing the same object twice would prefix its code and parameters
                // a second time.
                info = dataInfo;

                // When a match exists, its Id makes Save update that button instead of adding one,
                // and its IconPath is the icon that GetResourceIcon_Path may keep.
                if (checkConfiguration != null)
                {
                    info.Id = checkConfiguration.First().Id;
                    info.IconPath = checkConfiguration.First().IconPath;
                }

                // The dashboard id is appended to the code. For example, VERXMLDASH on dashboard
                // 42 becomes "VERXMLDASH_42".
                info.Code = $"{info.Code}_{info.IdConfiguracion}";
                // The credential placeholders are put in front of the caller's parameters. For
                // example, "VERXML &UUID" becomes "&USR &PASS VERXML &UUID".
                info.ExeParameters = $"&USR &PASS {dataInfo.ExeParameters}";
                info.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.DASHBOARD;
                info.Enabled = true;

                // Keeping the previous path lets the step below tell a reused icon from a newly
                // written one.
                string prevIconPath = info.IconPath;
                string relativePath = GetResourceIcon_Path(iconName, prevIconPath);
                info.IconPath = relativePath;

                result = buttonBal.Save(info);

                // The upload happens only after Save, because it needs the id that Save returns.
                // It is skipped when the existing icon file was reused.
                if (relativePath != prevIconPath)
                {
                    // The upload is recorded with the initials of the current global user,
                    // gUsuario.
                    buttonBal.UploadIconImageFile(result, relativePath, gUsuario.Iniciales);
                }

                return result;
            }
            catch (Exception exc)
            {
                // Like GetResourceIcon_Path, this reports the module and method where the failure
                // happened, so an icon error shows up here with that callee's name.
                throw new Exception($"Error en {exc.TargetSite.Module}/{exc.TargetSite.Name}: {exc.Message}");
            }
        }
    }
}
