using MinetraCore;
namespace AuditaNET.Classes {
    public class CLS_SATThreadControl {
        public CLS_SATThreadControl() {
        }
        /// <summary>
        /// Being const, these values are copied into calling assemblies at build time, so changing
        /// one requires rebuilding those callers.
        /// </summary>
        public class SATLinks {
            /// <summary>
            /// Url de la página de descarga SAT
            /// </summary>
            public const string MainPage = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
            /// <summary>
            /// Página de inicio de sesión con FIEL
            /// </summary>
            public const string FIELPage = "https://cfdiau.sat.gob.mx/nidp/app/login?id=SATx509Custom";
            /// <summary>
            /// Página de Consulta Emisor
            /// </summary>
            public const string InvoicePage = "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx/";
            /// <summary>
            /// Página de Consulta Receptor
            /// </summary>
            public const string ReceivedPage = "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx/";
            /// <summary>
            /// Lives on the authentication host, not the portal host, so ending the portal session
            /// alone does not reach this page.
            /// </summary>
            public const string LogoutPartPage = "https://cfdiau.sat.gob.mx/nidp/lofc.jsp";
            public const string LoginPartPage = "https://cfdiau.sat.gob.mx/nidp/wsfed/ep?id=SATUPCFDiCon";
            /// <summary>
            /// Relative path, unlike the other links, so it has to be joined to a host before it
            /// can be requested.
            /// </summary>
            public const string LogoutLink = "/logout.aspx?salir=y";
        }
    }
}
