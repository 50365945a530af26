//------------------------------------------------------------------------------
// The library's resources: the program's name (the system key it signs in under) and the ERP
// reconciliation form's button images (blank placeholders).
//------------------------------------------------------------------------------

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms.Properties {
    using System;

    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources {

        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal Resources() {
        }

        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }

        internal static string ProgramName {
            get {
                return ResourceManager.GetString("ProgramName", resourceCulture);
            }
        }

        internal static System.Drawing.Bitmap Save_icon {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("Save_icon", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap _2 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("_2", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap _24 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("_24", resourceCulture)));
            }
        }
    }
}
