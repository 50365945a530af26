namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects
{
    /// <summary>
    /// Options of the list checks. The values follow the codes the options take ("0", "1", "2"...)
    /// and the numbers the SQL compares (@Origen = 2 for clients); the program's screens name some
    /// values otherwise, and those names stand here beside them.
    /// </summary>
    public static class CLS_Enums_Info
    {
        public enum ArticleType { Articulo69 = 0, Articulo69B = 1, ISSAI = 2, Article69 = Articulo69, SAT69 = Articulo69, Emitidas = Articulo69, Article69B = Articulo69B, SAT69B = Articulo69B, Slider = Articulo69B }
        public enum InvoicesModule { AuditaNET = 0, Guardata = 1, Ambos = 2, Ninguno = 3, UsiControl = 4, Client = AuditaNET, Invoices = Guardata, Provider = Ambos, Payroll = Ninguno }
        public enum VerificationType { Local = 0, WebService = 1, CheckoutD = Local, Invoices = WebService, ByRfc = WebService }
        public enum OriginType { Proveedores = 0, Todos = 1, Clientes = 2, Ninguno = 3, Receiver = Proveedores, Received = Proveedores, All = Todos, Issued = Clientes, None = Ninguno }
        public enum SaveInvoiceTotals { NoGuardar = 0, Guardar = 1, dsSaveInvoices = NoGuardar, Table = Guardar }
        public enum SendMail { NoEnviar = 0, Enviar = 1, bNoSendMail = NoEnviar, bSendMail = Enviar, Send = Enviar }
        public enum DeleteFile { NoELiminar = 0, Eliminar = 1, bNoDeleteFile = NoELiminar, bDeleteFile = Eliminar }
        public enum TotalInvoices { ConTotalFacturacion = 0, SinTotalFacturacion = 1, FromXML = ConTotalFacturacion, FromUD = SinTotalFacturacion }
        public enum ConcentratedReport { ConDetalles = 0, SinDetalles = 1, bGroup = ConDetalles, bNoGroup = SinDetalles }
        public enum GeneralOrIndividual { General = 0, Individual = 1 }
        public enum LoadType { CargarGrid = 0, CargarGridVericacion = 1 }
        public enum SendForm { SinFormulario = 0, From_LNBL = 1 }
        public enum DownloadEstatus { ERROR = 0, EXISTOSO = 1 }
        public enum eCFDDirection { kDirectionIssued = 0, kDirectionReceived = 1, Issued = kDirectionIssued, Received = kDirectionReceived, Customer = kDirectionIssued, Supplier = kDirectionReceived }
    }
}
