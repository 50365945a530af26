namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties {
    using System;
    
    
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resources() {
        }
        
        /// <summary>
        ///   Returns the cached ResourceManager instance used by this class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Overrides the current thread's CurrentUICulture property for all
        ///   resource lookups using this strongly typed resource class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        internal static string Cuadres {
            get {
                return ResourceManager.GetString("Cuadres", resourceCulture);
            }
        }
        
        internal static string scr_CorreccionDuplicadosDocRel {
            get {
                return ResourceManager.GetString("scr_CorreccionDuplicadosDocRel", resourceCulture);
            }
        }
        
        internal static string SP_BulkInsertToTables {
            get {
                return ResourceManager.GetString("SP_BulkInsertToTables", resourceCulture);
            }
        }
        
        internal static string SP_REPORT_EGRESOS_EVVETRA {
            get {
                return ResourceManager.GetString("SP_REPORT_EGRESOS_EVVETRA", resourceCulture);
            }
        }
        
        internal static string SP_RPT_PAGOSAUDITANET {
            get {
                return ResourceManager.GetString("SP_RPT_PAGOSAUDITANET", resourceCulture);
            }
        }
        
        internal static string SP_RPT_PAGOSRECIBIDOSEXCEL_AUDITANET {
            get {
                return ResourceManager.GetString("SP_RPT_PAGOSRECIBIDOSEXCEL_AUDITANET", resourceCulture);
            }
        }
        
        internal static byte[] UsoCFDI4_0 {
            get {
                object obj = ResourceManager.GetObject("UsoCFDI4_0", resourceCulture);
                return ((byte[])(obj));
            }
        }
    }
}
