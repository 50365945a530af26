using System;
using System.Web.Services.Description;
using System.Web.Services.Protocols;

namespace CFDLib.CFDIInvoiceOne
{
    /// <summary>
    /// The operations of the InvoiceOne service that Facturak's cancellations call beside the
    /// stamp and the cancellation: the SAT status of a CFDI, the cancellation requests that a
    /// receiver has still to answer, and its answer to them. produccion picks the SAT's
    /// environment at the service.
    /// </summary>
    public partial class TimbreCFDI
    {
        private const string Ns = "http://tempuri.org/";

        [SoapDocumentMethod(Ns + "consultaEstatusCFDI", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public IOEstatusCfdi consultaEstatusCFDI(string nombreUsuario, string contrasena, bool produccion, Guid uuid, string rfcEmisor, string rfcReceptor, decimal total)
        {
            return (IOEstatusCfdi)Invoke("consultaEstatusCFDI", new object[] { nombreUsuario, contrasena, produccion, uuid, rfcEmisor, rfcReceptor, total })[0];
        }

        [SoapDocumentMethod(Ns + "consultaPendientesPorResponder", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public Guid[] consultaPendientesPorResponder(string nombreUsuario, string contrasena, bool produccion, string rfcReceptor)
        {
            return (Guid[])Invoke("consultaPendientesPorResponder", new object[] { nombreUsuario, contrasena, produccion, rfcReceptor })[0];
        }

        /// <summary>Accepts (aceptar) or rejects the cancellation of the receiver's CFDIs, signed with its PFX.</summary>
        [SoapDocumentMethod(Ns + "respondeSolicitudCancelacion", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public IOAcuseCancelacion respondeSolicitudCancelacion(string nombreUsuario, string contrasena, bool produccion, string rfcReceptor, Guid[] listaUuid, bool aceptar, string pfxBase64, string contrasenaPfx)
        {
            return (IOAcuseCancelacion)Invoke("respondeSolicitudCancelacion", new object[] { nombreUsuario, contrasena, produccion, rfcReceptor, listaUuid, aceptar, pfxBase64, contrasenaPfx })[0];
        }
    }

    /// <summary>The SAT status of a CFDI: Estado (Vigente, Cancelado), EsCancelable and EstatusCancelacion.</summary>
    [System.Xml.Serialization.XmlType(Namespace = "http://tempuri.org/")]
    public class IOEstatusCfdi
    {
        public string Estado { get; set; }
        public string EsCancelable { get; set; }
        public string EstatusCancelacion { get; set; }
    }
}
