namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties {
    
    
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "15.9.0.0")]
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {
        
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));
        
        public static Settings Default {
            get {
                return defaultInstance;
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        [global::System.Configuration.DefaultSettingValueAttribute("https://ws.vendor.example/WS/facturak/v33/FacturakService.asmx")]
        public string AuditaNETCore_mx_com_facturak_www_FacturakService {
            get {
                return ((string)(this["AuditaNETCore_mx_com_facturak_www_FacturakService"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Listado_Completo_69-B.csv")]
        public string Listado69B {
            get {
                return ((string)(this["Listado69B"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("C:\\WSHENET\\LORVAVEX\\MINETRA\\TEMP\\")]
        public string TempPath {
            get {
                return ((string)(this["TempPath"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Listado_Completo_69.csv")]
        public string Listado69 {
            get {
                return ((string)(this["Listado69"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Cancelados.csv")]
        public string Cancelados {
            get {
                return ((string)(this["Cancelados"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Condonadosart74CFF.csv")]
        public string CondonadosMultas {
            get {
                return ((string)(this["CondonadosMultas"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Condonadosart146BCFF.csv")]
        public string CondonadosConcursoMercantil {
            get {
                return ((string)(this["CondonadosConcursoMercantil"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Condonadosart21CFF.csv")]
        public string CondonadosRecargos {
            get {
                return ((string)(this["CondonadosRecargos"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/CondonadosporDecreto.csv")]
        public string CondonadosDecreto {
            get {
                return ((string)(this["CondonadosDecreto"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Retornoinversiones.csv")]
        public string RetornoInversiones {
            get {
                return ((string)(this["RetornoInversiones"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Exigibles.csv")]
        public string Exigibles {
            get {
                return ((string)(this["Exigibles"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Firmes.csv")]
        public string Firmes {
            get {
                return ((string)(this["Firmes"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/No%20localizados.csv")]
        public string NoLocalizados {
            get {
                return ((string)(this["NoLocalizados"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Sentencias.csv")]
        public string Sentencias {
            get {
                return ((string)(this["Sentencias"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Eliminados.csv")]
        public string Eliminados {
            get {
                return ((string)(this["Eliminados"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Definitivos.csv")]
        public string Definitivos {
            get {
                return ((string)(this["Definitivos"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Desvirtuados.csv")]
        public string Desvirtuados {
            get {
                return ((string)(this["Desvirtuados"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/Presuntos.csv")]
        public string Presuntos {
            get {
                return ((string)(this["Presuntos"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Documents/SentenciasFavorables.csv")]
        public string SentenciasFavorables {
            get {
                return ((string)(this["SentenciasFavorables"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Paginas/datos/vinculo.html?page=ListCompleta69.html")]
        public string URLCatalogo69 {
            get {
                return ((string)(this["URLCatalogo69"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://omawww.sat.gob.mx/cifras_sat/Paginas/datos/vinculo.html?page=ListCompleta69B.h" +
            "tml")]
        public string URLCatalogo69B {
            get {
                return ((string)(this["URLCatalogo69B"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("contacto@vendor.example")]
        public string EmailArticulo69 {
            get {
                return ((string)(this["EmailArticulo69"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("3578")]
        public int ServerZeroPort {
            get {
                return ((int)(this["ServerZeroPort"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("127.0.0.1")]
        public string ServerZeroHostName {
            get {
                return ((string)(this["ServerZeroHostName"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        [global::System.Configuration.DefaultSettingValueAttribute("https://ws.vendor.example/WS/auditanet/RequestService/Service.asmx")]
        public string AuditaNETCore_v1_3_0_13_RequestService_Service {
            get {
                return ((string)(this["AuditaNETCore_v1_3_0_13_RequestService_Service"]));
            }
        }
    }
}
