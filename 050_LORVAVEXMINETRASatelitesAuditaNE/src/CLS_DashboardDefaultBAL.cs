/*
 * Registers a fixed set of data dashboards and their launch buttons, reusing any record found by
 * name. Each local GetOrCreate method looks up the dashboard by its name string, falls back to a
 * new entity, and overwrites its name, description, XML and type. It then builds its filter
 * questions, saves only when UpdateByChk is set, and returns the stored Id. Most XML definitions
 * come from resource strings that GetDecryptData decrypts when they are Base64; literal Replace
 * calls then rewrite parts of that text, and GetDashVersion reads a version tag from the same text
 * for the description. Buttons are attached afterwards through GetOrCreateProcessIntoDashboard or
 * AddProcessVisualizarPDFandXMLxUUID, which need a positive dashboard Id and write an icon PNG to
 * a temp folder before saving.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using LORVAVEX.EVRERA;
using System;
using System.Collections.Generic;
using System.Linq;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Holds no dashboard state beyond the delegate field, and each method creates its own
    /// data-access objects. Calls are therefore independent, except that the button methods need
    /// the Id returned by a dashboard method.
    /// </summary>
    public class CLS_DashboardDefaultBAL
    {
        /// <summary>
        /// Passed to GetId to find the stored record and written back as its Name. If it changes,
        /// later calls stop finding the old record and build a new entity instead.
        /// </summary>
        public const string EmpresaVsSATAnual = "eDash_EmpresaVsSATAnual";
        /// <summary>
        /// GetOrCreateDashCFDIParcialidades picks one of these two names from origin and derives
        /// XMLName from it, e.g. Dashboard_AN_CFDI_Parcialidades_Ingreso.xml.
        /// </summary>
        public const string DashboardCFDIParcialidadIngreso = "Dashboard_AN_CFDI_Parcialidades_Ingreso";
        public const string DashboardCFDIParcialidadEgreso = "Dashboard_AN_CFDI_Parcialidades_Egreso";
        /// <summary>
        /// GetOrCreateDashUsoCFDI picks one of these two names from dashType "1" or "2".
        /// </summary>
        public const string DashboardUsoCFDIGeneral = "Dashboard_AN_Uso_CFDI_General";
        public const string DashboardUsoCFDIIncidencias = "Dashboard_AN_Uso_CFDI_Incidencias";
        public const string DashboardClaveProductoServicio = "Dashboard_AN_ClaveProductoServicio";
        public const string DashboardVisorSATAN = "Dashboard_Visor_Ingreso_SAT_AuditaNet";
        public const string DashboardVisorVersus = "Dashboard_Visor_Ingreso_SAT_Versus";

        /// <summary>
        /// File name placed in ExeFullPath of the PDF and XML buttons, whose ProcessType is
        /// WinForm.
        /// </summary>
        private const string AuditaNETWinForm = "AuditaNetWinForms.v4.0.2.0.dll";

        /// <summary>
        /// Created once per instance and used only by the two viewer methods, which convert its
        /// return value to int.
        /// </summary>
        private Guardata.Core.BusinessLayer.CLS_DashboardsBAL DashboardGBAL;
        public CLS_DashboardDefaultBAL()
        {
            DashboardGBAL = new Guardata.Core.BusinessLayer.CLS_DashboardsBAL();
        }


        /// <summary>
        /// Finds the annual dashboard by name or starts a new entity, refreshes its fields and
        /// three mandatory filters, and returns its Id. The XML is taken from the resource as is,
        /// without GetDecryptData, and the description carries no version. Errors propagate
        /// unwrapped because there is no try block.
        /// </summary>
        public int GetOrCreateEmpresaVsSATAnual()
        {
            int id = 0;
            CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA sqlMaster = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();            
            CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL DashBAL = new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL();
            var dName = EmpresaVsSATAnual;
            // GetId resolves the name to an Id that GetEntityObject loads. A null result and a
            // non-positive Id both count as no stored record, so a fresh entity is used.
            var Dash_EmpresaVsSATAnual = DashBAL.GetEntityObject(DashBAL.GetId(dName));

            if (Dash_EmpresaVsSATAnual == null || Dash_EmpresaVsSATAnual.Id <= 0)
            {
                Dash_EmpresaVsSATAnual = new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardInfo();
            }

            // Fields are overwritten even for an existing record, so a saved dashboard is brought
            // in line with the current resource text when it is saved.
            Dash_EmpresaVsSATAnual.Name = dName;
            Dash_EmpresaVsSATAnual.Description = "Dashboard Empresa vs SAT Anual";
            Dash_EmpresaVsSATAnual.XMLName = "Dash_EmpresaVsSATAnual.xml";
            Dash_EmpresaVsSATAnual.XMLContent = Core.Properties.Resources.Dash_EmpresaVsSATAnual;
            Dash_EmpresaVsSATAnual.DashboardType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardInfo.eDashboardType.Data;

            #region Preguntas
            // The question list is rebuilt from scratch on every call, in the order of the Add
            // calls, and handed to Save together with the dashboard.
            List<CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo> Dash_EmpresaVsSATAnualQR = new List<CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo>();
            CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo anioQ = new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo();
            anioQ.FilterName = "@ANIO";
            anioQ.FilterPrompt = "Año";
            anioQ.FieldType = "NUMERO";
            anioQ.CompareOperator = "=";
            anioQ.Obligatorio = true;
            Dash_EmpresaVsSATAnualQR.Add(anioQ);

            CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo origenQ = new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo();
            origenQ.FilterName = "@ORIGEN";
            origenQ.FilterPrompt = "Origen";
            origenQ.FieldType = "TEXTO";
            origenQ.CompareOperator = "=";
            origenQ.Obligatorio = true;
            Dash_EmpresaVsSATAnualQR.Add(origenQ);

            CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo inicialesQ = new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo();
            inicialesQ.FilterName = "@INICIALES";
            inicialesQ.FilterPrompt = "Iniciales";
            inicialesQ.FieldType = "CLAVE";
            inicialesQ.CompareOperator = "=";
            inicialesQ.Obligatorio = true;
            Dash_EmpresaVsSATAnualQR.Add(inicialesQ);
            #endregion

            // Save runs only when UpdateByChk is true on the loaded or new entity. Otherwise
            // nothing is written and the result depends only on the entity's Id.
            if (Dash_EmpresaVsSATAnual.UpdateByChk)
            {
                id = DashBAL.Save(Dash_EmpresaVsSATAnual, Dash_EmpresaVsSATAnualQR);
            }

            // A positive entity Id wins over Save's return value. When the Id is not positive, the
            // method returns Save's result, or 0 if Save was skipped.
            if (Dash_EmpresaVsSATAnual.Id > 0)
            {
                id = Dash_EmpresaVsSATAnual.Id;
            }
            return id;
        }

        /// <summary>
        /// Builds the installment dashboard for origin "Clientes" (Ingreso) or "Proveedores"
        /// (Egreso). Any other value, including null, throws before any data access, and the catch
        /// rewraps that exception like any other.
        /// </summary>
        public int GetOrCreateDashCFDIParcialidades(string origin)
        {
            try
            {
                int id = 0;
                string type = null;
                string dashboardName = null;
                // Both origins share one resource. The two variants differ only by the text
                // substitutions, the name and the origin question below.
                string resource = Resources.Dashboard_AN_CFDI_Parcialidades;

                switch (origin)
                {
                    case "Clientes":
                        type = "Ingreso";
                        dashboardName = DashboardCFDIParcialidadIngreso;
                        break;
                    case "Proveedores":
                        type = "Egreso";
                        dashboardName = DashboardCFDIParcialidadEgreso;
                        break;
                    default:
                        throw new Exception($"Origen '{origin}' para el Dashboard Invalido");
                }

                CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL DashBAL = new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL();
                var dashboard = DashBAL.GetEntityObject(DashBAL.GetId(dashboardName));

                if (dashboard == null || dashboard.Id <= 0)
                {
                    dashboard = new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardInfo();
                }

                // Decrypts when Base64, then rewrites two literals. For "Clientes", the heading
                // "DETALLES COMPROBANTES" becomes "DETALLE DE COMPROBANTES INGRESO", and
                // "RPT_AN_CFDI_PARCIALIDADES_ORG" loses its _ORG suffix. Replace is
                // case-sensitive, so a literal that is not present leaves the text unchanged.
                dashboard.XMLContent = GetDecryptData(resource).Replace("DETALLES COMPROBANTES", $"DETALLE DE COMPROBANTES {type.ToUpper()}").Replace("RPT_AN_CFDI_PARCIALIDADES_ORG", $"RPT_AN_CFDI_PARCIALIDADES");
                dashboard.Name = dashboardName;
                // Prefixes the version read from the same resource, e.g. "(v1.2.0) Dashboard ...
                // (Proveedores)", or v1.0.0 when the resource has no version tag.
                dashboard.Description = $"({GetDashVersion(resource)}) Dashboard sobre comprobantes, parcialidades y metodos de pago ({origin})";
                dashboard.XMLName = dashboardName + ".xml";
                dashboard.DashboardType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardInfo.eDashboardType.Data;
                #region Preguntas
                // Four mandatory questions. TIPO and ORIGEN are SoloLectura with defaults, ORIGEN
                // getting the upper-cased origin such as "CLIENTES", while the two dates have no
                // default.
                List<CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo> questions = new List<CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo>
                {
                    // OJO: TIPO CON UN VALOR DURO
                    new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo()
                    {
                        Obligatorio = true
                        , DefaultValue = "Ingreso"
                        , FilterPrompt = "TIPO: "
                        , FilterName = "@TIPO"
                        , FieldType = "TEXTO"
                        , CompareOperator = "Igual a"
                        , SoloLectura = true
                    },
                    new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo(){
                        Obligatorio = true
                        , FilterPrompt = "FECHA INICIAL: "
                        , FilterName = "@FHA_INIT"
                        , FieldType = "FECHA"
                        , CompareOperator = "Igual a"
                        , SoloLectura = false
                    },
                    new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo()
                    {
                        Obligatorio = true
                        , FilterPrompt = "FECHA FINAL: "
                        , FilterName = "@FHA_END"
                        , FieldType = "FECHA"
                        , CompareOperator = "Igual a"
                        , SoloLectura = false
                    },
                    new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo()
                    {
                        Obligatorio = true
                        , DefaultValue = origin.ToUpperInvariant()
                        , FilterPrompt = "ORIGEN: "
                        , FilterName = "@ORIGEN"
                        , FieldType = "TEXTO"
                        , CompareOperator = "Igual a"
                        , SoloLectura = true
                    }
                };
                #endregion
                // Same rule as the annual dashboard: save only when flagged, then prefer the
                // entity's own positive Id.
                if (dashboard.UpdateByChk)
                {
                    id = DashBAL.Save(dashboard, questions);
                }
                if (dashboard.Id > 0)
                {
                    id = dashboard.Id;
                }
                return id;
            }
            catch (Exception ex)
            {
                // Rewraps any failure, including the invalid-origin exception, as a plain
                // Exception whose message is the throwing method's name plus the original message.
                // Callers receive only that combined text.
                throw new Exception(string.Format($"{ex.TargetSite.Name}: {ex.Message}"));
            }
        }

        /// <summary>
        /// Builds one of the two usage dashboards from dashType "1" (general) or "2" (incidents),
        /// each with its own resource. Any other string throws and is rewrapped by the catch.
        /// </summary>
        public int GetOrCreateDashUsoCFDI(string dashType)
        {
            try
            {
                int id = 0;
                string dashboardName = null;
                string resource = null;

                switch (dashType)
                {
                    case "1":
                        dashboardName = DashboardUsoCFDIGeneral;
                        resource = Resources.Dashboard_AN_Uso_CFDI_General;
                        break;
                    case "2":
                        dashboardName = DashboardUsoCFDIIncidencias;
                        resource = Resources.Dashboard_AN_Uso_CFDI_Incidencias;
                        break;
                    default:
                        throw new Exception($"Tipo '{dashType}' de Dashboard Invalido");
                }

                CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL DashBAL = new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL();
                var dashboard = DashBAL.GetEntityObject(DashBAL.GetId(dashboardName));

                if (dashboard == null || dashboard.Id <= 0)
                {
                    dashboard = new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardInfo();
                }

                dashboard.Name = dashboardName;
                // The description ends with the mode text, e.g. "(v1.0.0) Dashboard de Uso de CFDI
                // con Procedure Modo 2".
                dashboard.Description = $"({GetDashVersion(resource)}) Dashboard de Uso de CFDI con Procedure Modo {dashType}";
                dashboard.XMLName = dashboardName + ".xml";
                // Only the procedure literal is rewritten, dropping its _ORG suffix. ToUpper on an
                // already upper-case literal leaves it as it is.
                dashboard.XMLContent = GetDecryptData(resource).Replace("RPT_AN_USO_CFDI_COMMON_ORG", $"RPT_AN_USO_CFDI_COMMON".ToUpper());
                dashboard.DashboardType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardInfo.eDashboardType.Data;
                #region Preguntas
                // Five questions. ORIGEN defaults to "Proveedores" and carries a help list looked
                // up by key, the two dates are mandatory, and REGIMEN FISCAL is the only optional
                // one. MODO is SoloLectura with dashType as its default, so it matches the chosen
                // resource.
                List<CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo> questions = new List<CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo>
                {
                    new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo()
                    {
                        Obligatorio = true
                        , DefaultValue = "Proveedores"
                        , FilterPrompt = "ORIGEN: "
                        , FilterName = "@ORIGEN"
                        , FieldType = "TEXTO"
                        , CompareOperator = "Igual a"
                        , HelpId = new CoreFoundation.eBook.BusinessLayer.CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina"),
                    },
                    new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo()
                    {
                        Obligatorio = true
                        ,FilterPrompt = "FECHA INICIAL: "
                        , FilterName = "@FHA_INIT"
                        , FieldType = "FECHA"
                        , CompareOperator = "Igual a"
                        , SoloLectura = false
                    },
                    new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo()
                    {
                        Obligatorio = true
                        ,FilterPrompt = "FECHA FINAL: "
                        , FilterName = "@FHA_END"
                        , FieldType = "FECHA"
                        , CompareOperator = "Igual a"
                        , SoloLectura = false
                    },
                    new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo()
                    {
                        Obligatorio = false
                        ,FilterPrompt = "REGIMEN FISCAL: "
                        , FilterName = "@MI_REGIMEN"
                        , FieldType = "TEXTO"
                        , CompareOperator = "Igual a"
                        , SoloLectura = true
                    },
                    new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo()
                    {
                        Obligatorio = true
                        , DefaultValue = dashType
                        , FilterPrompt = "MODO: "
                        , FilterName = "@MODO"
                        , FieldType = "NUMERO"
                        , CompareOperator = "Igual a"
                        , SoloLectura = true
                    }
                };
                #endregion
                if (dashboard.UpdateByChk)
                {
                    id = DashBAL.Save(dashboard, questions);
                }
                if (dashboard.Id > 0)
                {
                    id = dashboard.Id;
                }
                return id;
            }
            catch (Exception ex)
            {
                // Same message-only rewrapping as the installment method.
                throw new Exception(string.Format($"{ex.TargetSite.Name}: {ex.Message}"));
            }
        }

        /// <summary>
        /// Builds the product/service key dashboard with three mandatory filters. Unlike the other
        /// lists, its dates use &gt;= and &lt;= operators, bounding the range from FECHAINICIAL to
        /// FECHAFINAL on both ends.
        /// </summary>
        public int GetOrCreateIngresosxClaveProductoServicio()
        {
            try
            {
                int id = 0;
                string dashboardName = DashboardClaveProductoServicio;
                string resource = Resources.Dashboard_AN_Clave_Producto_Servicio;

                CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL DashBAL = new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL();
                var dashboard = DashBAL.GetEntityObject(DashBAL.GetId(dashboardName));

                if (dashboard == null || dashboard.Id <= 0)
                {
                    dashboard = new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardInfo();
                }

                dashboard.Name = dashboardName;
                dashboard.Description = $"({GetDashVersion(resource)}) Dashboard de Ingresos y Egresos con Clave Producto Servicio de los CFDI´s";
                dashboard.XMLName = dashboardName + ".xml";
                // Renames the procedure literal RPT_CLAVEPRODUCTOSERVICIO to its RPT_AN_ form in
                // the decrypted XML.
                dashboard.XMLContent = GetDecryptData(resource).Replace("RPT_CLAVEPRODUCTOSERVICIO", $"RPT_AN_CLAVEPRODUCTOSERVICIO".ToUpper());
                dashboard.DashboardType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardInfo.eDashboardType.Data;
                #region Preguntas
                List<CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo> questions = new List<CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo>();

                // HelpId is resolved by a help lookup on each call, so the question stores
                // whatever that lookup returns at build time.
                CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo _origenQ = new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo
                {
                    FilterName = "@ORIGEN",
                    FilterPrompt = "ORIGEN",
                    FieldType = "TEXTO",
                    CompareOperator = "=",
                    HelpId = new CoreFoundation.eBook.BusinessLayer.CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina"),
                    Obligatorio = true
                };
                questions.Add(_origenQ);

                CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo _initQ = new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo
                {
                    FilterName = "@FECHAINICIAL",
                    FilterPrompt = "FECHA INICIAL",
                    FieldType = "FECHA",
                    CompareOperator = ">=",
                    Obligatorio = true
                };
                questions.Add(_initQ);

                CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo _endQ = new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo
                {
                    FilterName = "@FECHAFINAL",
                    FilterPrompt = "FECHA FINAL",
                    FieldType = "FECHA",
                    CompareOperator = "<=",
                    Obligatorio = true
                };
                questions.Add(_endQ);
                #endregion
                if (dashboard.UpdateByChk)
                {
                    id = DashBAL.Save(dashboard, questions);
                }
                if (dashboard.Id > 0)
                {
                    id = dashboard.Id;
                }
                return id;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format($"{ex.TargetSite.Name}: {ex.Message}"));
            }
        }

        public int GetOrCreateDashboardPagosERPvsAuditaNET()
        {
            try
            {
                int id = 0;
                // Unlike the other dashboards, the name is a local literal rather than a class
                // constant, and the XMLName set below is not derived from it.
                string dashboardName = "eDash_PagosERPvsAuditaNET";
                string resource = Resources.Dashboard_ERPvsAuditaNET;

                CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL DashBAL = new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL();
                var dashboard = DashBAL.GetEntityObject(DashBAL.GetId(dashboardName));

                if (dashboard == null || dashboard.Id <= 0)
                {
                    dashboard = new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardInfo();
                }

                dashboard.Name = dashboardName;
                dashboard.Description = $"({GetDashVersion(resource)}) Dashboard de Pagos ERP vs AuditaNET";
                dashboard.XMLName = "Dashboard_ERPvsAuditaNET.xml";
                dashboard.XMLContent = GetDecryptData(resource).Replace("RPT_PagosERPvsAuditaNET", $"RPT_AN_PAGOSERPVSAUDITANET".ToUpper());
                dashboard.DashboardType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardInfo.eDashboardType.Data;
                // Forcing the flag makes the check below always true, so this dashboard is saved
                // on every call, unlike the others.
                dashboard.UpdateByChk = true;
                #region Preguntas
                // Three mandatory filters, year, month and origin, each with its own help key. One
                // variable is reused but given a new instance before each Add, so the list holds
                // three separate objects.
                List<CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo> questions = new List<CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo>();

                var question = new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo();
                question.FilterName = "@ANIO";
                question.FilterPrompt = "Año";
                question.FieldType = "NUMERO";
                question.CompareOperator = "=";
                question.Obligatorio = true;
                question.HelpId = new CoreFoundation.eBook.BusinessLayer.CLS_HELP().GetHelpId("AYUDA-Anios");
                questions.Add(question);

                question = new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo();
                question.FilterName = "@MES";
                question.FilterPrompt = "Mes";
                question.FieldType = "NUMERO";
                question.CompareOperator = "=";
                question.Obligatorio = true;
                question.HelpId = new CoreFoundation.eBook.BusinessLayer.CLS_HELP().GetHelpId("AYUDA-Meses");
                questions.Add(question);

                question = new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo();
                question.FilterName = "@ORIGEN";
                question.FilterPrompt = "Origen";
                question.FieldType = "TEXTO";
                question.CompareOperator = "=";
                question.Obligatorio = true;
                question.HelpId = new CoreFoundation.eBook.BusinessLayer.CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina");
                questions.Add(question);
                #endregion
                if (dashboard.UpdateByChk)
                {
                    id = DashBAL.Save(dashboard, questions);
                }
                if (dashboard.Id > 0)
                {
                    id = dashboard.Id;
                }

                // Both buttons run the same executable with order 1 and the same icon key. FindBy
                // tells them apart by prompt, so each is created at most once. If id is 0, neither
                // call does anything. The first call's stored parameters become "&USR &PASS VERXML
                // &UUIDSAT".
                GetOrCreateProcessIntoDashboard(id, "VERXML &UUIDSAT", 1,
                    "AuditaNET.exe", CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Exe,
                    "BtnVerXML", "Ver XML Factura", "Ver XML de la Factura correspondiente al Pago ERP");

                GetOrCreateProcessIntoDashboard(id, "VERXMLPAGOS &IDPAGOSAT", 1,
                    "AuditaNET.exe", CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Exe,
                    "BtnVerXML", "Ver XML REP", "Ver XML del REP correspondiente al Pago ERP");

                return id;

            }
            catch (Exception ex)
            {
                // Uses nameof for the prefix, so the message names this method even when the
                // failure came from a callee.
                throw new Exception($"{nameof(GetOrCreateDashboardPagosERPvsAuditaNET)}: {ex.Message}");
            }
        }

        /// <summary>
        /// Delegates entirely to the other business layer with argument 1; there is no local
        /// lookup, XML handling or question list.
        /// </summary>
        public int GetOrCreateDashVisorSAT()
        {
            return (int)DashboardGBAL.GetOrCreateDashVisorSAT(1);
        }
        public int GetOrCreateDashVisorVersus()
        {
            return (int)DashboardGBAL.GetOrCreateDashVisorVersus();
        }

        /// <summary>
        /// Adds "Ver PDF" (order 1) and "Ver XML" (order 2) buttons to a dashboard, each only when
        /// no button with that prompt exists. A button is saved only if its icon file was written.
        /// The result is true in every case, so callers cannot tell whether anything was created.
        /// </summary>
        public bool AddProcessVisualizarPDFandXMLxUUID(int dashboardId)
        {
            string iconPath = "";
            int buttonId = 0;
            if (dashboardId > 0)
            {
                CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button Btns = new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button();

                LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo Button = new CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo()
                {
                    IdConfiguracion = dashboardId,
                    ProgramName = "Minetra",
                    ProgramSectionName = "Dashboard",
                    Prompt = "Ver PDF"
                };
                // FindBy receives the partly filled button as a template: dashboard Id, program
                // name, section name and prompt. Matching is therefore per prompt within the
                // dashboard.
                List<CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo> buttons = Btns.FindBy(Button);

                if (buttons == null || buttons.Count <= 0)
                {
                    Button.IdConfiguracion = dashboardId;
                    Button.ProgramName = "Minetra";
                    Button.ProgramSectionName = "Dashboard";
                    Button.Prompt = "Ver PDF";
                    Button.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Panel;
                    Button.Description = "Permite visualizar la factura en formato PDF.";
                    Button.ExeFullPath = AuditaNETWinForm;
                    Button.ExeParameters = "&USR &PASS VERPDF &UUID";
                    Button.Order = 1;
                    Button.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.WinForm;
                    Button.Enabled = true;

                    // Save and icon upload both sit inside the file check. A missing icon leaves
                    // the button unsaved, and a later call tries again because FindBy still finds
                    // nothing.
                    iconPath = GetResourceIcon_Path("BtnVerRPT");
                    if (!string.IsNullOrEmpty(iconPath) && System.IO.File.Exists(iconPath))
                    {
                        Button.IconPath = iconPath;

                        buttonId = Btns.Save(Button);
                        // The upload uses the Id returned by Save and the initials of the global
                        // current user.
                        Btns.UploadIconImageFile(buttonId, iconPath, LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales);
                    }
                }
                // Fresh template for the second button. Its program and section names come from
                // this initializer, which is why the block below does not set them again.
                Button = new CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo()
                {
                    IdConfiguracion = dashboardId,
                    ProgramName = "Minetra",
                    ProgramSectionName = "Dashboard",
                    Prompt = "Ver XML"
                };
                buttons = Btns.FindBy(Button);
                if (buttons == null || buttons.Count <= 0)
                {
                    Button.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.WinForm;
                    Button.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Panel;
                    Button.Description = "Permite visualizar el XML de la factura.";
                    Button.ExeFullPath = AuditaNETWinForm;
                    Button.ExeParameters = "&USR &PASS VERXML &UUID";
                    Button.Order = 2;
                    Button.Enabled = true;

                    iconPath = GetResourceIcon_Path("BtnVerXML");
                    if (!string.IsNullOrEmpty(iconPath) && System.IO.File.Exists(iconPath))
                    {
                        Button.IconPath = iconPath;

                        buttonId = Btns.Save(Button);
                        Btns.UploadIconImageFile(buttonId, iconPath, LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales);
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Writes the icon image for a known button key to a PNG in CXCTmp under the working
        /// directory and returns that path. The file name is the key plus a timestamp in
        /// yyyyMMddHHmmss form, so two calls for one key within the same second share a path. Files
        /// are never deleted here.
        /// </summary>
        private string GetResourceIcon_Path(string btn)
        {
            try
            {
                // Environment.CurrentDirectory follows the process working directory, so the
                // folder moves with it and is created when absent.
                string tmpPath = System.IO.Path.Combine(Environment.CurrentDirectory, "CXCTmp");
                string src = $"{btn}_{DateTime.Now.ToString("yyyyMMddHHmmss")}.PNG";
                string tmpResource = System.IO.Path.Combine(tmpPath, src);

                if (!System.IO.Directory.Exists(tmpPath))
                    System.IO.Directory.CreateDirectory(tmpPath);

                // Only three keys write a file. Any other key falls through, and the returned path
                // points to nothing, which makes callers' File.Exists check fail and skip the
                // save.
                switch (btn)
                {
                    case "BtnVerRPT":
                        // using disposes each resource image right after it is written to disk.
                        using (var rptIcon = Resources.Reports_icon) { rptIcon.Save(tmpResource); }
                        break;
                    case "BtnVerXML":
                        using (var xmlIcon = Resources.XML_Data_2) { xmlIcon.Save(tmpResource); }
                        break;
                    case "BtnSyncSAT":
                        using (var syncIcon = Resources.ImportacionDescarga) { syncIcon.Save(tmpResource); }
                        break;
                }
                return tmpResource;

            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Attaches one executable button with parameters "ANRM", order 1 and the BtnSyncSAT icon.
        /// It returns whatever GetOrCreateProcessIntoDashboard returns.
        /// </summary>
        public int CreateOrCreateProcessSyncPortalSAT(int dashboardId)
        {
            string execParams = "ANRM";
            short orderProcess = 1;
            string execPath = "AuditaNET.exe";
            CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType processType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Exe;
            string iconName = "BtnSyncSAT", promt = "Sincronizar Portal SAT", description = "Sincronizar el Portal Ingreso SAT";

            return GetOrCreateProcessIntoDashboard(dashboardId, execParams, orderProcess, execPath, processType, iconName, promt, description);
        }

        /// <summary>
        /// Looks up a button by dashboard Id and prompt; when none exists, fills in the rest,
        /// writes the icon and saves. It returns the new Id only when a button was saved. An
        /// existing button, a non-positive dashboardId or an unwritten icon all give 0.
        /// </summary>
        public int GetOrCreateProcessIntoDashboard(int dashboardId, string execParams, short orderProcess, string execPath,
            CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType processType, string iconName,
            string promt, string description = "")
        {
            string iconPath = "";
            int buttonId = 0;
            if (dashboardId > 0)
            {
                CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button Btns = new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button();

                LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo Button = new CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo()
                {
                    IdConfiguracion = dashboardId,
                    ProgramName = "Minetra",
                    ProgramSectionName = "Dashboard",
                    Prompt = promt
                };
                List<CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo> buttons = Btns.FindBy(Button);

                if (buttons == null || buttons.Count <= 0)
                {
                    Button.IdConfiguracion = dashboardId;
                    Button.ProgramName = "Minetra";
                    Button.ProgramSectionName = "Dashboard";
                    Button.Prompt = promt;
                    Button.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Panel;
                    Button.Description = description;
                    Button.ExeFullPath = execPath;
                    // The fixed prefix is always added, e.g. execParams "ANRM" becomes "&USR &PASS
                    // ANRM".
                    Button.ExeParameters = "&USR &PASS " + execParams;
                    Button.Order = orderProcess;
                    Button.ProcessType = processType;
                    Button.Enabled = true;

                    iconPath = GetResourceIcon_Path(iconName);
                    if (!string.IsNullOrEmpty(iconPath) && System.IO.File.Exists(iconPath))
                    {
                        Button.IconPath = iconPath;

                        buttonId = Btns.Save(Button);
                        Btns.UploadIconImageFile(buttonId, iconPath, LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales);
                    }
                }
            }
            return buttonId;
        }

        /// <summary>
        /// Extracts a quoted version such as 'v2.3.1' from the VERSION_DASH attribute of the
        /// decrypted resource, or returns "v1.0.0" when the pattern does not match.
        /// </summary>
        public string GetDashVersion(string Resource)
        {
            var Script = GetDecryptData(Resource);
            // The pattern needs the Expression attribute right after the name and one whitespace
            // character. The version must start with v or V followed by three digit groups.
            var MatchVersion = System.Text.RegularExpressions.Regex.Match(Script, @"Name=""VERSION_DASH""\sExpression=""'[vV]\d{1,}.\d{1,}.\d{1,}'""", System.Text.RegularExpressions.RegexOptions.Singleline);
            // The match text ends with ="'v2.3.1'", so the last piece after splitting on '=' is
            // "'v2.3.1'" with its outer double quotes, ten characters. With no match, Value is
            // empty, the piece is empty, and the apostrophe check returns the default.
            var Aux = MatchVersion.Value.Split('=').Last();
            if (!Aux.Contains("'"))
            {
                return "v1.0.0";
            }
            else
            {
                // Drops the double quote and apostrophe from each end: Substring(2, 10 - 4) gives
                // "v2.3.1".
                return (Aux.Substring(2, Aux.Length - 4));
            }
        }

        /// <summary>
        /// Returns the resource unchanged unless Funciones.IsBase64String accepts it, and
        /// AES256-decrypts it otherwise. Plain-text XML thus passes straight through. Every local
        /// dashboard method except the annual one reads its XML through here, and GetDashVersion
        /// calls it again on the same resource.
        /// </summary>
        public string GetDecryptData(string Resource)
        {
            if (!Funciones.IsBase64String(Resource)) return Resource;
            return LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.AES256_Decrypt(Resource);
        }
    }
}
