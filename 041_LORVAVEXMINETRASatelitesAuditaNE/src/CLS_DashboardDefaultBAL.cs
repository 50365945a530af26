/*
 * Registers the default dashboards of the audit module in the dashboard store and attaches their
 * toolbar buttons. The GetOrCreate methods that build a dashboard themselves look it up by a fixed
 * name. They reuse the stored record when its Id is positive or start a blank one, then fill the
 * name, description, layout XML and prompt filters, save when UpdateByChk allows, and add buttons
 * through the CreateOrCreateProcess methods. Layout XML comes from resources that GetDecryptData
 * decrypts when they are Base64, and GetDashVersion reads the version shown in the description
 * from the same resource. Every button goes through GetOrCreateProcessIntoDashboard, which upserts
 * it and prepares its icon file with GetResourceIcon_Path.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Funciones;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.GLOBAL;
using CLS_OptionTypeInfo = LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Keeps only the fields set in the constructor; each dashboard method creates its own
    /// CLS_DashboardBAL, so calls share no data-access object apart from DashboardGBAL used by the
    /// two visor methods.
    /// </summary>
    public class CLS_DashboardDefaultBAL
    {
        /// <summary>
        /// These names are the lookup keys passed to GetId, so changing one makes the lookup miss
        /// the dashboard already stored under the old name and a new record is started.
        /// </summary>
        public const string EmpresaVsSATAnual = "eDash_EmpresaVsSATAnual";
        public const string DashboardCFDIParcialidadIngreso = "Dashboard_AN_CFDI_Parcialidades_Ingreso";
        public const string DashboardCFDIParcialidadEgreso = "Dashboard_AN_CFDI_Parcialidades_Egreso";
        public const string DashboardUsoCFDIGeneral = "Dashboard_AN_Uso_CFDI_General";
        public const string DashboardUsoCFDIIncidencias = "Dashboard_AN_Uso_CFDI_Incidencias";
        public const string DashboardClaveProductoServicio = "Dashboard_AN_ClaveProductoServicio";
        public const string DashboardVisorSATAN = "Dashboard_Visor_Ingreso_SAT_AuditaNet";
        public const string DashboardVisorVersus = "Dashboard_Visor_Ingreso_SAT_Versus";
        public const string DashboardPagosERPvsAN = "eDash_PagosERPvsAuditaNET";

        /// <summary>
        /// Executable placed in ExeFullPath of the portal sync button only; every other button
        /// points to AuditaNETWinForm.
        /// </summary>
        private readonly string AuditaNET = "AuditaNET.exe";
        private readonly string AuditaNETWinForm;

        private readonly CLS_DashboardsBAL DashboardGBAL;

        public CLS_DashboardDefaultBAL()
        {
            DashboardGBAL = new CLS_DashboardsBAL();
            // Resolved once per instance, so all buttons created through this object share the
            // same ExeFullPath value.
            AuditaNETWinForm = new CLS_Funciones().GetReferenceVersionDll("AuditaNET", "AuditaNetWinForms");
        }

        /// <summary>
        /// Returns the stored Id when the dashboard already existed, otherwise the id returned by
        /// Save, and 0 when Save was skipped and the record has no positive Id.
        /// </summary>
        public int GetOrCreateEmpresaVsSATAnual()
        {
            var dashboardId = 0;
            var dataMaster = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();

            var dashboard = new CLS_DashboardBAL();
            var dashName = EmpresaVsSATAnual;
            // The name is turned into an id, then the full record is loaded; a null record or a
            // non-positive Id both mean the dashboard is not stored yet, so a blank record is
            // used.
            var dataInfo = dashboard.GetEntityObject(dashboard.GetId(dashName));
            if (dataInfo == null || dataInfo.Id <= 0)
            {
                dataInfo = new CLS_DashboardInfo();
            }
            dataInfo.Name = dashName;
            dataInfo.Description = "Dashboard Empresa vs SAT Anual";
            dataInfo.XMLName = "Dash_EmpresaVsSATAnual.xml";
            // Unlike the other dashboards, this resource is stored as is, without GetDecryptData
            // or name replacements, and no buttons are attached afterwards.
            dataInfo.XMLContent = Resources.Dash_EmpresaVsSATAnual;
            dataInfo.DashboardType = CLS_DashboardInfo.eDashboardType.eDashboard;

            // Three mandatory prompts, year, origin and initials, each compared with equality.
            var dashFilters = new List<CLS_DashboardQuestionInfo>();
            var dashPrommptAnio = new CLS_DashboardQuestionInfo
            {
                FilterName = "@ANIO",
                FilterPrompt = "Año",
                FieldType = "NUMERO",
                CompareOperator = "=",
                Obligatorio = true
            };
            dashFilters.Add(dashPrommptAnio);
            var dashPrommptOrigen = new CLS_DashboardQuestionInfo
            {
                FilterName = "@ORIGEN",
                FilterPrompt = "Origen",
                FieldType = "TEXTO",
                CompareOperator = "=",
                Obligatorio = true
            };
            dashFilters.Add(dashPrommptOrigen);
            var dashPrommptIniciales = new CLS_DashboardQuestionInfo()
            {
                FilterName = "@INICIALES",
                FilterPrompt = "Iniciales",
                FieldType = "CLAVE",
                CompareOperator = "=",
                Obligatorio = true
            };
            dashFilters.Add(dashPrommptIniciales);

            // Save runs only when UpdateByChk is set on the loaded or blank record; otherwise the
            // stored dashboard and its filters are left untouched.
            if (dataInfo.UpdateByChk)
            {
                dashboardId = dashboard.Save(dataInfo, dashFilters);
            }
            // A positive existing Id takes precedence over whatever Save returned.
            if (dataInfo.Id > 0)
            {
                dashboardId = dataInfo.Id;
            }

            return dashboardId;
        }

        /// <summary>
        /// Accepts only "Clientes" or "Proveedores", matched case-sensitively; any other value,
        /// null included, reaches the default branch and throws before the store is touched.
        /// </summary>
        public int GetOrCreateDashCFDIParcialidades(string origin)
        {
            try
            {
                var dashboardId = 0; string kindEnglish = null, dashName = null;
                var dashResource = Resources.Dashboard_AN_CFDI_Parcialidades;

                switch (origin)
                {
                    case "Clientes":
                        kindEnglish = "Ingreso";
                        dashName = DashboardCFDIParcialidadIngreso;
                        break;
                    case "Proveedores":
                        kindEnglish = "Egreso";
                        dashName = DashboardCFDIParcialidadEgreso;
                        break;
                    default:
                        throw new Exception("Origen '" + origin + "' para el Dashboard Invalido");
                }

                var dashboard = new CLS_DashboardBAL();
                var dataInfo = dashboard.GetEntityObject(dashboard.GetId(dashName));
                if (dataInfo == null || dataInfo.Id <= 0)
                {
                    dataInfo = new CLS_DashboardInfo();

                }
                // Both origins share one resource, so these replacements are what sets the two
                // layouts apart. For "Proveedores" the title text "DETALLES COMPROBANTES" becomes
                // "DETALLE DE COMPROBANTES EGRESO", and the data source named with the _ORG suffix
                // is renamed to RPT_AN_CFDI_PARCIALIDADES.
                dataInfo.XMLContent = GetDecryptData(dashResource).Replace("DETALLES COMPROBANTES", "DETALLE DE COMPROBANTES " + kindEnglish.ToUpper()).Replace("RPT_AN_CFDI_PARCIALIDADES_ORG", "RPT_AN_CFDI_PARCIALIDADES");
                dataInfo.Name = dashName;
                // GetDashVersion decrypts the resource again to read its version, giving for
                // example "(v1.2.0) Dashboard sobre comprobantes, parcialidades y metodos de pago
                // (Clientes)".
                dataInfo.Description = "(" + GetDashVersion(dashResource) + ") Dashboard sobre comprobantes, parcialidades y metodos de pago (" + origin + ")";
                dataInfo.XMLName = dashName + ".xml";
                dataInfo.DashboardType = CLS_DashboardInfo.eDashboardType.eDashboard;

                if (dataInfo.UpdateByChk)
                {
                    // @TIPO and @ORIGEN are read-only prompts with preset values, and @ORIGEN
                    // receives the origin in upper case, for example "PROVEEDORES"; only the two
                    // dates are left for the user to fill.
                    dashboardId = dashboard.Save(dataInfo, new List<CLS_DashboardQuestionInfo>
                    {
                        new CLS_DashboardQuestionInfo {Obligatorio = true, DefaultValue = "Ingreso", FilterPrompt = "TIPO: ", FilterName = "@TIPO", FieldType = "TEXTO", CompareOperator = "Igual a", SoloLectura = true},
                        new CLS_DashboardQuestionInfo {Obligatorio = true, FilterPrompt = "FECHA INICIAL: ", FilterName = "@FHA_INIT", FieldType = "FECHA", CompareOperator = "Igual a", SoloLectura = false},
                        new CLS_DashboardQuestionInfo {Obligatorio = true, FilterPrompt = "FECHA FINAL: ", FilterName = "@FHA_END", FieldType = "FECHA", CompareOperator = "Igual a", SoloLectura = false},
                        new CLS_DashboardQuestionInfo {Obligatorio = true, DefaultValue = origin.ToUpperInvariant(), FilterPrompt = "ORIGEN: ", FilterName = "@ORIGEN", FieldType = "TEXTO", CompareOperator = "Igual a", SoloLectura = true}
                    });
                }
                if (dataInfo.Id > 0)
                {
                    dashboardId = dataInfo.Id;
                }
                // Buttons are upserted on every call, even when Save was skipped; the XML button
                // takes order 0 and the PDF button order 1.
                CreateOrCreateProcessVerXML(dashboardId, 0);
                CreateOrCreateProcessVerPDF(dashboardId, 1);
                return dashboardId;
            }
            catch (Exception e)
            {
                // The new exception carries only the failing method's name and the message, not
                // the original exception or its stack trace.
                throw new Exception(string.Format($"{e.TargetSite.Name}: {e.Message}"));
            }
        }

        public int GetOrCreateDashUsoCFDI(string dashType)
        {
            try
            {
                var dashboardId = 0; string dashName = null, dashResource = null;
                switch (dashType)
                {
                    case "1":
                        dashName = DashboardUsoCFDIGeneral;
                        dashResource = Resources.Dashboard_AN_Uso_CFDI_General;
                        break;
                    case "2":
                        dashName = DashboardUsoCFDIIncidencias;
                        dashResource = Resources.Dashboard_AN_Uso_CFDI_Incidencias;
                        break;
                    default:
                        throw new Exception("Tipo '" + dashType + "' de Dashboard Invalido");
                }

                var dashboard = new CLS_DashboardBAL();
                var dataInfo = dashboard.GetEntityObject(dashboard.GetId(dashName));
                if (dataInfo == null || dataInfo.Id <= 0)
                {
                    dataInfo = new CLS_DashboardInfo();
                }
                dataInfo.Name = dashName;
                dataInfo.Description = "(" + GetDashVersion(dashResource) + ") Dashboard de Uso de CFDI con Procedure Modo " + dashType;
                dataInfo.XMLName = dashName + ".xml";
                // Renames the data source from its _ORG name to RPT_AN_USO_CFDI_COMMON; ToUpper
                // leaves that literal unchanged.
                dataInfo.XMLContent = GetDecryptData(dashResource).Replace("RPT_AN_USO_CFDI_COMMON_ORG", "RPT_AN_USO_CFDI_COMMON".ToUpper());
                dataInfo.DashboardType = CLS_DashboardInfo.eDashboardType.eDashboard;

                if (dataInfo.UpdateByChk)
                {
                    // @ORIGEN defaults to "Proveedores" and gets a help list through GetHelpId;
                    // @MI_REGIMEN is the only optional prompt in this set.
                    dashboardId = dashboard.Save(dataInfo, new List<CLS_DashboardQuestionInfo>
                    {
                        new CLS_DashboardQuestionInfo {Obligatorio = true, DefaultValue = "Proveedores", FilterPrompt = "ORIGEN: ", FilterName = "@ORIGEN", FieldType = "TEXTO", CompareOperator = "Igual a", HelpId =new CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina")},
                        new CLS_DashboardQuestionInfo {Obligatorio = true, FilterPrompt = "FECHA INICIAL: ", FilterName = "@FHA_INIT", FieldType = "FECHA", CompareOperator = "Igual a", SoloLectura = false},
                        new CLS_DashboardQuestionInfo {Obligatorio = true, FilterPrompt = "FECHA FINAL: ", FilterName = "@FHA_END", FieldType = "FECHA", CompareOperator = "Igual a", SoloLectura = false},
                        new CLS_DashboardQuestionInfo {Obligatorio = false, FilterPrompt = "REGIMEN FISCAL: ", FilterName = "@MI_REGIMEN", FieldType = "TEXTO", CompareOperator = "Igual a", SoloLectura = true},
                        new CLS_DashboardQuestionInfo {Obligatorio = true, DefaultValue = dashType, FilterPrompt = "MODO: ", FilterName = "@MODO", FieldType = "NUMERO", CompareOperator = "Igual a", SoloLectura = true}
                    });
                }
                if (dataInfo.Id > 0)
                {
                    dashboardId = dataInfo.Id;
                }
                // Same button pair as the other CFDI dashboards, XML at order 0 and PDF at order
                // 1, added whether or not Save ran.
                CreateOrCreateProcessVerXML(dashboardId, 0);
                CreateOrCreateProcessVerPDF(dashboardId, 1);
                return dashboardId;
            }
            catch (Exception e)
            {
                throw new Exception(string.Format($"{e.TargetSite.Name}: {e.Message}"));
            }
        }

        public int GetOrCreateIngresosxClaveProductoServicio()
        {
            try
            {
                var dashboardId = 0;
                var dashName = DashboardClaveProductoServicio;
                var dashResource = Resources.Dashboard_AN_Clave_Producto_Servicio;
                var dashboard = new CLS_DashboardBAL();

                var dataInfo = dashboard.GetEntityObject(dashboard.GetId(dashName));
                if (dataInfo == null || dataInfo.Id <= 0)
                {
                    dataInfo = new CLS_DashboardInfo();
                }
                dataInfo.Name = dashName;
                dataInfo.Description = "(" + GetDashVersion(dashResource) + ") Dashboard de Ingresos y Egresos con Clave Producto Servicio de los CFDI´s";
                dataInfo.XMLName = dashName + ".xml";
                // Adds the AN_ prefix to the data source name; the new name does not contain the
                // old one as a substring, so resource text already holding
                // RPT_AN_CLAVEPRODUCTOSERVICIO is not matched.
                dataInfo.XMLContent = GetDecryptData(dashResource).Replace("RPT_CLAVEPRODUCTOSERVICIO", "RPT_AN_CLAVEPRODUCTOSERVICIO".ToUpper());
                dataInfo.DashboardType = CLS_DashboardInfo.eDashboardType.eDashboard;

                var dashFilters = new List<CLS_DashboardQuestionInfo>();
                var dashPrompOrigin = new CLS_DashboardQuestionInfo
                {
                    FilterName = "@ORIGEN",
                    FilterPrompt = "ORIGEN",
                    FieldType = "TEXTO",
                    CompareOperator = "=",
                    HelpId = new CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina"),
                    Obligatorio = true,
                };
                dashFilters.Add(dashPrompOrigin);
                // Unlike the other dashboards, the date prompts carry the operators >= and <=
                // instead of equality.
                var dashPrompDateIni = new CLS_DashboardQuestionInfo
                {
                    FilterName = "@FECHAINICIAL",
                    FilterPrompt = "FECHA INICIAL",
                    FieldType = "FECHA",
                    CompareOperator = ">=",
                    Obligatorio = true,
                };
                dashFilters.Add(dashPrompDateIni);
                var dashPrompDateFInal = new CLS_DashboardQuestionInfo
                {
                    FilterName = "@FECHAFINAL",
                    FilterPrompt = "FECHA FINAL",
                    FieldType = "FECHA",
                    CompareOperator = "<=",
                    Obligatorio = true,
                };
                dashFilters.Add(dashPrompDateFInal);

                if (dataInfo.UpdateByChk)
                {
                    dashboardId = dashboard.Save(dataInfo, dashFilters);
                }
                if (dataInfo.Id > 0)
                {
                    dashboardId = dataInfo.Id;
                }
                CreateOrCreateProcessVerXML(dashboardId, 0);
                CreateOrCreateProcessVerPDF(dashboardId, 1);
                return dashboardId;
            }
            catch (Exception e)
            {
                throw new Exception(string.Format($"{e.TargetSite.Name}: {e.Message}"));
            }
        }

        /// <summary>
        /// Always saves, because UpdateByChk is forced to true, and attaches three buttons at
        /// orders 1 to 3 instead of the XML and PDF pair.
        /// </summary>
        public int GetOrCreateDashboardPagosERPvsAuditaNET()
        {
            try
            {
                var dashboardId = 0;
                var dashName = DashboardPagosERPvsAN;
                var dashResource = Resources.Dashboard_ERPvsAuditaNET;
                var dashboard = new CLS_DashboardBAL();

                var dataInfo = dashboard.GetEntityObject(dashboard.GetId(dashName));
                if (dataInfo == null || dataInfo.Id <= 0)
                {
                    dataInfo = new CLS_DashboardInfo();
                }
                dataInfo.Name = dashName;
                dataInfo.Description = "(" + GetDashVersion(dashResource) + ") Dashboard de Pagos ERP vs AuditaNET";
                dataInfo.XMLName = "Dashboard_ERPvsAuditaNET.xml";
                // All three steps are case-sensitive. "PagosERPvsAuditaNET" is first upper-cased;
                // the regex then prefixes only the occurrences not already preceded by RPT_AN_, so
                // "PagosERPvsAuditaNET" ends as "RPT_AN_PAGOSERPVSAUDITANET", while
                // "RPT_AN_PagosERPvsAuditaNET" only changes case. Last, the data source caption
                // "SQL Data Source 1" takes the same name.
                dataInfo.XMLContent = Regex.Replace(GetDecryptData(dashResource).Replace("PagosERPvsAuditaNET", "PAGOSERPVSAUDITANET"),
                    "(?<!RPT_AN_)PAGOSERPVSAUDITANET", "RPT_AN_PAGOSERPVSAUDITANET".ToUpper())
                    .Replace("SQL Data Source 1", "RPT_AN_PAGOSERPVSAUDITANET".ToUpper());
                dataInfo.DashboardType = CLS_DashboardInfo.eDashboardType.eDashboard;
                // Forcing the flag overrides the value on the stored record, so layout and filters
                // are rewritten on every call.
                dataInfo.UpdateByChk = true;

                var dashFilters = new List<CLS_DashboardQuestionInfo>();
                var dashPrompYear = new CLS_DashboardQuestionInfo
                {
                    FilterName = "@ANIO",
                    FilterPrompt = "Año",
                    FieldType = "NUMERO",
                    CompareOperator = "=",
                    Obligatorio = true,
                    HelpId = new CLS_HELP().GetHelpId("AYUDA-Anios")
                };
                dashFilters.Add(dashPrompYear);
                var dashPrompMonthIni = new CLS_DashboardQuestionInfo
                {
                    FilterName = "@MES",
                    FilterPrompt = "Mes",
                    FieldType = "NUMERO",
                    CompareOperator = "=",
                    Obligatorio = true,
                    HelpId = new CLS_HELP().GetHelpId("AYUDA-Meses-")
                };
                dashFilters.Add(dashPrompMonthIni);
                var dashPrompSource = new CLS_DashboardQuestionInfo
                {
                    FilterName = "@ORIGEN",
                    FilterPrompt = "Origen",
                    FieldType = "TEXTO",
                    CompareOperator = "=",
                    Obligatorio = true,
                    HelpId = new CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina")
                };
                dashFilters.Add(dashPrompSource);

                if (dataInfo.UpdateByChk)
                {
                    dashboardId = dashboard.Save(dataInfo, dashFilters);
                }
                if (dataInfo.Id > 0)
                {
                    dashboardId = dataInfo.Id;
                }

                // The two XML buttons share the BtnVerXML icon but stay separate records, because
                // the upsert key uses the Prompt, "Ver XML Factura" versus "Ver XML REP".
                CreateOrCreateProcessVerXMLFact(dashboardId, 1);
                CreateOrCreateProcessVerXMLERP(dashboardId, 2);
                CreateOrCreateProcessImportPayments(dashboardId, 3);

                return dashboardId;
            }
            catch (Exception e)
            {                
                // Unlike the other methods, the message prefix is a fixed method name instead of
                // TargetSite.
                throw new Exception("GetOrCreateDashboardPagosERPvsAuditaNET: " + e.Message);
            }
        }

        /// <summary>
        /// Creation is delegated to CLS_DashboardsBAL with argument 1 and its result is cast to
        /// int; then the sync, XML and PDF buttons are added at orders 0, 1 and 2.
        /// </summary>
        public int GetOrCreateDashVisorSAT()
        {
            var dashboardId = (int)DashboardGBAL.GetOrCreateDashVisorSAT(1);
            CreateOrCreateProcessSyncPortalSAT(dashboardId, 0);
            CreateOrCreateProcessVerXML(dashboardId, 1);
            CreateOrCreateProcessVerPDF(dashboardId, 2);
            return dashboardId;
        }

        /// <summary>
        /// This dashboard gets only the portal sync button, at order 0.
        /// </summary>
        public int GetOrCreateDashVisorVersus()
        {
            var dashboardId = (int)DashboardGBAL.GetOrCreateDashVisorVersus();
            CreateOrCreateProcessSyncPortalSAT(dashboardId, 0);
            return dashboardId;
        }

        /// <summary>
        /// Targets the executable named in AuditaNET with parameter ANRM; after the upsert the
        /// stored parameters read "&amp;USR &amp;PASS ANRM".
        /// </summary>
        public int CreateOrCreateProcessSyncPortalSAT(int dashboardId, short position)
        {
            return GetOrCreateProcessIntoDashboard("BtnSyncSAT", new CLS_ButtonInfo
            {
                IdConfiguracion = dashboardId,
                Code = "SYNCSATDASH",
                Prompt = "Sincronizar Portal SAT",
                Description = "Sincronizar el Portal Ingreso SAT",
                ProcessType = CLS_ButtonInfo.eType.Ejecutar,
                ExeFullPath = AuditaNET,
                ExeParameters = "ANRM",
                Order = position,
            });
        }

        /// <summary>
        /// &amp;UUID is stored as a literal token in ExeParameters; nothing in this class
        /// substitutes it.
        /// </summary>
        public int CreateOrCreateProcessVerXML(int dashboardId, short position)
        {
            return GetOrCreateProcessIntoDashboard("BtnVerXML", new CLS_ButtonInfo
            {
                IdConfiguracion = dashboardId,
                Code = "VERXMLDASH",
                Prompt = "Ver XML",
                Description = "Permite visualizar la factura en formato XML",
                ProcessType = CLS_ButtonInfo.eType.ReporteConConfiguracionXML,
                ExeFullPath = AuditaNETWinForm,
                ExeParameters = "VERXML &UUID",
                Order = position,
            });
        }

        /// <summary>
        /// Same as the XML button except for the prompt, the icon and the VERPDF command; the
        /// distinct prompt keeps it a separate record on the same dashboard.
        /// </summary>
        public int CreateOrCreateProcessVerPDF(int dashboardId, short position)
        {
            return GetOrCreateProcessIntoDashboard("BtnVerPDF", new CLS_ButtonInfo
            {
                IdConfiguracion = dashboardId,
                Code = "VERPDFDASH",
                Prompt = "Ver PDF",
                Description = "Permite visualizar la factura en formato PDF",
                ProcessType = CLS_ButtonInfo.eType.ReporteConConfiguracionXML,
                ExeFullPath = AuditaNETWinForm,
                ExeParameters = "VERPDF &UUID",
                Order = position,
            });
        }

        /// <summary>
        /// Passes the &amp;UUIDSAT token instead of &amp;UUID, for rows of the payments dashboard.
        /// </summary>
        public int CreateOrCreateProcessVerXMLFact(int dashboardId, short position)
        {
            return GetOrCreateProcessIntoDashboard("BtnVerXML", new CLS_ButtonInfo
            {
                IdConfiguracion = dashboardId,
                Code = "VERXMLFACTDASH",
                Prompt = "Ver XML Factura",
                Description = "Ver XML de la Factura correspondiente al Pago ERP",
                ProcessType = CLS_ButtonInfo.eType.ReporteConConfiguracionXML,
                ExeFullPath = AuditaNETWinForm,
                ExeParameters = "VERXML &UUIDSAT",
                Order = position,
            });
        }

        /// <summary>
        /// The stored Code becomes VERPDFERPDASH followed by an underscore and the dashboard id;
        /// the lookup key is the Prompt, so the Code does not decide which record is updated.
        /// </summary>
        public int CreateOrCreateProcessVerXMLERP(int dashboardId, short position)
        {
            return GetOrCreateProcessIntoDashboard("BtnVerXML", new CLS_ButtonInfo
            {
                IdConfiguracion = dashboardId,
                Code = "VERPDFERPDASH",
                Prompt = "Ver XML REP",
                Description = "Ver XML del REP correspondiente al Pago ERP",
                ProcessType = CLS_ButtonInfo.eType.ReporteConConfiguracionXML,
                ExeFullPath = AuditaNETWinForm,
                ExeParameters = "VERXMLPAGOS &IDPAGOSAT",
                Order = position,
            });
        }

        /// <summary>
        /// Uses the report icon and passes ANDC to the WinForms target.
        /// </summary>
        public int CreateOrCreateProcessImportPayments(int dashboardId, short position)
        {
            return GetOrCreateProcessIntoDashboard("BtnVerRPT", new CLS_ButtonInfo
            {
                IdConfiguracion = dashboardId,
                Code = "IMPAYDASH",
                Prompt = "Importar Pagos",
                Description = "Importar Layouts de Pagos ERP",
                ProcessType = CLS_ButtonInfo.eType.ReporteConConfiguracionXML,
                ExeFullPath = AuditaNETWinForm,
                ExeParameters = "ANDC",
                Order = position,
            });
        }        

        #region Incluidos desde AN_Dashboard.cs
        /// <summary>
        /// Example: a match of Name="VERSION_DASH" Expression="'v2.0.1'" splits on '=' into three
        /// parts, the last being "'v2.0.1'" with its double quotes; cutting two characters from
        /// each end leaves v2.0.1.
        /// </summary>
        public string GetDashVersion(string Resource)
        {
            // The pattern expects exactly one whitespace between the two attributes, and its dots
            // are unescaped, so any character between the numbers also matches.
            var tmpList = Regex.Match(GetDecryptData(Resource), "Name=\"VERSION_DASH\"\\sExpression=\"'[vV]\\d{1,}.\\d{1,}.\\d{1,}'\"", RegexOptions.Singleline).Value.Split('=');
            var version = tmpList.Last();
            // With no match, Value is empty, Split yields a single empty string without a quote,
            // and the default v1.0.0 is returned.
            if (!version.Contains("'"))
                return "v1.0.0";
            return version.Substring(2, version.Length - 4);
        }

        /// <summary>
        /// Text that fails the Base64 test is returned unchanged as plain XML, and Base64 text is
        /// decrypted with AES256_Decrypt. Nothing is cached, so each dashboard method decrypts its
        /// resource twice, once for the version and once for the layout.
        /// </summary>
        public string GetDecryptData(string Resource)
        {
            return LORVAVEX.EVRERA.Funciones.IsBase64String(Resource) == false
                ? Resource
                : CLS_Encryption.AES256_Decrypt(Resource);
        }

        /// <summary>
        /// Returns prevPath when that file still exists; otherwise writes the matching embedded
        /// image to a new file and returns the new path.
        /// </summary>
        public string GetResourceIcon_Path(string btnName, string prevPath = null)
        {
            try
            {
                if (!string.IsNullOrEmpty(prevPath) && File.Exists(prevPath))
                    return prevPath;
                // The folder sits under the process's current directory, which can differ from the
                // assembly location depending on how the program was started.
                var iconsDir = Path.Combine(Environment.CurrentDirectory, "AN_Icons");
                if (!Directory.Exists(iconsDir))
                    Directory.CreateDirectory(iconsDir);
                // The timestamp has one-second resolution, as in BtnVerXML_yyyyMMddHHmmss.png; the
                // folder is created before the name is checked, so an unknown name still leaves
                // the folder behind.
                string btnPath = Path.Combine(iconsDir, btnName + "_" + DateTime.Now.ToString("yyyyMMddHHmmss") + ".png");
                // ToUpper makes the match case-insensitive, so "BtnVerXML" and "btnverxml" pick
                // the same image.
                switch (btnName.ToUpper())
                {
                    case "BTNVERRPT":
                        using (var icon = Resources.simple_report) { icon.Save(btnPath); }
                        break;
                    case "BTNVERXML":
                        using (var icon = Resources.simple_xml) { icon.Save(btnPath); }
                        break;
                    case "BTNVERPDF":
                        using (var icon = Resources.simple_pdf) { icon.Save(btnPath); }
                        break;
                    case "BTNSYNCSAT":
                        using (var icon = Resources.ImportacionDescarga) { icon.Save(btnPath); }
                        break;
                    case "BTNEXCEL":
                        using (var icon = Resources.simple_excel) { icon.Save(btnPath); }
                        break;
                    default:
                        // This exception is caught below and rethrown with the module and method
                        // name added to its message.
                        throw new Exception("Opción " + btnName + " no existe como icono asignable dentro de los recursos");
                }
                return btnPath;
            }
            catch (Exception e)
            {
                // TargetSite names the method where the exception was raised, so errors from the
                // image save show that method instead of this one.
                throw new Exception($"Error en {e.TargetSite.Module}/{e.TargetSite.Name}: {e.Message}");
            }
        }

        /// <summary>
        /// Upserts a dashboard toolbar button, using the pair IdConfiguracion and Prompt as the key
        /// within the Minetra/Dashboard section. It mutates the dataInfo it is given and returns
        /// the saved button id.
        /// </summary>
        public int GetOrCreateProcessIntoDashboard(string iconName, CLS_ButtonInfo dataInfo)
        {
            try
            {
                var buttonId = 0;
                var button = new CLS_Button();

                // Program and section are written onto the caller's object before the lookup, so
                // the search and the later save use the same scope.
                dataInfo.ProgramName = "Minetra";
                dataInfo.ProgramSectionName = "Dashboard";
                // Code is not part of the search, so a second button with the same prompt on one
                // dashboard updates the existing record instead of adding one.
                var dataList = button.FindBy(new CLS_ButtonInfo()
                {
                    IdConfiguracion = dataInfo.IdConfiguracion,
                    Prompt = dataInfo.Prompt,
                    ProgramName = dataInfo.ProgramName,
                    ProgramSectionName = dataInfo.ProgramSectionName
                });
                CLS_ButtonInfo dashBtnData = null;
                if (dataList == null)
                {
                    dashBtnData = new CLS_ButtonInfo();
                }
                // From here dashBtnData is the caller's own object, so every change below is
                // visible to the caller after the call.
                dashBtnData = dataInfo;
                // A non-null result must hold at least one item, because First() throws on an
                // empty sequence. Only the first match's Id and IconPath are copied, so Save
                // updates that record.
                if (dataList != null)
                {
                    dashBtnData.Id = dataList.First().Id;
                    dashBtnData.IconPath = dataList.First().IconPath;
                }
                // Example: Code VERXMLDASH on dashboard 42 becomes VERXMLDASH_42. Passing the same
                // instance twice would add the suffix and the credentials prefix again; the
                // CreateOrCreateProcess methods build a fresh object on each call.
                dashBtnData.Code = $"{dashBtnData.Code}_{dashBtnData.IdConfiguracion}";
                // The credential tokens go first, for example "&USR &PASS VERXML &UUID".
                dashBtnData.ExeParameters = "&USR &PASS " + dataInfo.ExeParameters;
                dashBtnData.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.btnDashBIDefaultButton;
                dashBtnData.Enabled = true;
                // The stored path is kept so that a still-existing icon file is reused and not
                // uploaded again.
                var previousIconPath = dashBtnData.IconPath;
                var fileNewPath = GetResourceIcon_Path(iconName, dashBtnData.IconPath);
                dashBtnData.IconPath = fileNewPath;

                // Save comes before the upload because the upload needs the button id it returns.
                buttonId = button.Save(dashBtnData);
                // The upload runs for new buttons, whose path starts null, and whenever the stored
                // icon file was missing and a new one was written.
                if (fileNewPath != previousIconPath)
                    button.UploadIconImageFile(buttonId, fileNewPath, gUsuario.Iniciales);
                return buttonId;
            }
            catch (Exception e)
            {
                throw new Exception($"Error en {e.TargetSite.Module}/{e.TargetSite.Name}: {e.Message}");
            }
        }
        #endregion
    }
}
