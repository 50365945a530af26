namespace SATProcessCore.Properties {
    
    
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.10.0.0")]
    public sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {
        
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));
        
        public static Settings Default {
            get {
                return defaultInstance;
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        [global::System.Configuration.DefaultSettingValueAttribute("http://www.invoicing.example/Services/v33/InvoiceService.asmx")]
        public string AuditaNETCore_mx_com_dalvatix_www_DalvatixService {
            get {
                return ((string)(this["AuditaNETCore_mx_com_dalvatix_www_DalvatixService"]));
            }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Listado_Completo_69-B.csv")]
        public string Listado69B {
            get {
                return ((string)(this["Listado69B"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("C:\\WSHENET\\LORVAVEX\\MINETRA\\TEMP\\")]
        public string TempPath {
            get {
                return ((string)(this["TempPath"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Listado_Completo_69.csv")]
        public string Listado69 {
            get {
                return ((string)(this["Listado69"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Cancelados.csv")]
        public string Cancelados {
            get {
                return ((string)(this["Cancelados"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Condonadosart74CFF.csv")]
        public string CondonadosMultas {
            get {
                return ((string)(this["CondonadosMultas"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Condonadosart146BCFF.csv")]
        public string CondonadosConcursoMercantil {
            get {
                return ((string)(this["CondonadosConcursoMercantil"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Condonadosart21CFF.csv")]
        public string CondonadosRecargos {
            get {
                return ((string)(this["CondonadosRecargos"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/CondonadosporDecreto.csv")]
        public string CondonadosDecreto {
            get {
                return ((string)(this["CondonadosDecreto"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Retornoinversiones.csv")]
        public string RetornoInversiones {
            get {
                return ((string)(this["RetornoInversiones"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Exigibles.csv")]
        public string Exigibles {
            get {
                return ((string)(this["Exigibles"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Firmes.csv")]
        public string Firmes {
            get {
                return ((string)(this["Firmes"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/No%20localizados.csv")]
        public string NoLocalizados {
            get {
                return ((string)(this["NoLocalizados"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Sentencias.csv")]
        public string Sentencias {
            get {
                return ((string)(this["Sentencias"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Eliminados.csv")]
        public string Eliminados {
            get {
                return ((string)(this["Eliminados"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Definitivos.csv")]
        public string Definitivos {
            get {
                return ((string)(this["Definitivos"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Desvirtuados.csv")]
        public string Desvirtuados {
            get {
                return ((string)(this["Desvirtuados"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Presuntos.csv")]
        public string Presuntos {
            get {
                return ((string)(this["Presuntos"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/SentenciasFavorables.csv")]
        public string SentenciasFavorables {
            get {
                return ((string)(this["SentenciasFavorables"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Paginas/datos/vinculo.html?page=ListCompleta69" +
            ".html")]
        public string URLCatalogo69 {
            get {
                return ((string)(this["URLCatalogo69"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Paginas/datos/vinculo.html?page=ListCompleta69" +
            "B.html")]
        public string URLCatalogo69B {
            get {
                return ((string)(this["URLCatalogo69B"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("contacto@correo.example")]
        public string EmailArticulo69 {
            get {
                return ((string)(this["EmailArticulo69"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("3578")]
        public int ServerZeroPort {
            get {
                return ((int)(this["ServerZeroPort"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("127.0.0.1")]
        public string ServerZeroHostName {
            get {
                return ((string)(this["ServerZeroHostName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        [global::System.Configuration.DefaultSettingValueAttribute("http://www.services.example/RequestService/Service.asmx")]
        public string AuditaNETCore_v1_3_0_13_RequestService_Service {
            get {
                return ((string)(this["AuditaNETCore_v1_3_0_13_RequestService_Service"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("3600")]
        public int AuditaNetServicePort {
            get {
                return ((int)(this["AuditaNetServicePort"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://www.services.example/Downloads/51/AuditaNET/ServiceDefaultBooks/")]
        public string AuditaNetBookDefaultUrl {
            get {
                return ((string)(this["AuditaNetBookDefaultUrl"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        [global::System.Configuration.DefaultSettingValueAttribute("https://www.services.example/WS/auditanet/RequestService/Service.asmx")]
        public string SATProcessCore_RequestService1_Service {
            get {
                return ((string)(this["SATProcessCore_RequestService1_Service"]));
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("0")]
        public int SourcePermissionsData {
            get {
                return ((int)(this["SourcePermissionsData"]));
            }
            set {
                this["SourcePermissionsData"] = value;
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("12")]
        public int MaxIntentsMetadata {
            get {
                return ((int)(this["MaxIntentsMetadata"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("DownloadServiceSettings.xml")]
        public string ServiceConfigurationFileName {
            get {
                return ((string)(this["ServiceConfigurationFileName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("0")]
        public int SaveLogFiles {
            get {
                return ((int)(this["SaveLogFiles"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        [global::System.Configuration.DefaultSettingValueAttribute("https://www.services.example/WS/products/ProductsService/Service.asmx")]
        public string SATProcessCore_ProductsService_Service {
            get {
                return ((string)(this["SATProcessCore_ProductsService_Service"]));
            }
        }
    }
}
