/*
 * Describes the payloads of a SOAP invoicing service as XML-serializable classes, plus the event
 * arguments that hand asynchronous call results to completion handlers. AppInfoCfdi is nested
 * inside SoapHeaderAplicativoGratuito, so invoice details reach the service through the request
 * header object rather than through a method parameter. IOAcuseTimbradoCfdi is the Result type of
 * all four CompletedEventArgs classes, and IOAcuseCancelacion bundles a receipt string with an
 * array of per-UUID ComprobanteCancelado entries. The classes only store values; none of them
 * validates or converts what it holds.
 */
namespace CFDLib.CFDIInvoiceOne {
    
    
    /// <summary>
    /// Invoice metadata carried in the request header. With XmlSerializer each public property
    /// becomes a child element named after the property; value-type members such as
    /// Id_TipoFormaPago or Bit_Pagada are always written, so an unset int goes out as 0, while a
    /// null string property is left out entirely.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")]
    [global::System.SerializableAttribute()]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class AppInfoCfdi {
        
        /// <summary>
        /// Unlike the other identifiers this Guid is not nullable, so it is always serialized and a
        /// caller that never sets it sends the field's default value instead of omitting the
        /// element.
        /// </summary>
        private System.Guid id_Num_EmisorField;
        
        /// <summary>
        /// Paired with IsNullable=true on its property, a null here is written as an element marked
        /// xsi:nil="true" instead of being dropped, and reading such an element sets the value back
        /// to null.
        /// </summary>
        private System.Nullable<System.Guid> id_Num_ReceptorField;
        
        private System.Nullable<System.Guid> id_UsuarioField;
        
        private System.Nullable<System.Guid> id_OficinaField;
        
        private string importeLetraField;
        
        private int id_TipoFormaPagoField;
        
        private System.Nullable<System.Guid> id_FolioField;
        
        private int id_TipoCFDIField;
        
        private int id_MonedaField;
        
        private bool bit_PagadaField;
        
        /// <summary>
        /// Optional number: an unset Folio is sent as nil, whereas Id_TipoCFDI and Id_Moneda, being
        /// plain ints, always send a number.
        /// </summary>
        private System.Nullable<int> folioField;
        
        private string formaPagoTextoField;
        
        private string comentarioConceptoField;
        
        private string id_tickets_ListaField;
        
        private string id_tickets_HASHField;
        
        private string numeroClienteField;
        
        private string numeroOrdenField;
        
        private string numeroProveedorField;
        
        private string nombreAgenteVentasField;
        
        private string nombreCompradorField;
        
        private string nombreComercialField;
        
        private string observacionesField;
        
        /// <summary>
        /// Carries no XmlElement attribute, so the element name is the property name and the
        /// element takes the type's XML namespace.
        /// </summary>
        public System.Guid Id_Num_Emisor {
            get {
                return this.id_Num_EmisorField;
            }
            set {
                this.id_Num_EmisorField = value;
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public System.Nullable<System.Guid> Id_Num_Receptor {
            get {
                return this.id_Num_ReceptorField;
            }
            set {
                this.id_Num_ReceptorField = value;
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public System.Nullable<System.Guid> Id_Usuario {
            get {
                return this.id_UsuarioField;
            }
            set {
                this.id_UsuarioField = value;
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public System.Nullable<System.Guid> Id_Oficina {
            get {
                return this.id_OficinaField;
            }
            set {
                this.id_OficinaField = value;
            }
        }
        
        public string ImporteLetra {
            get {
                return this.importeLetraField;
            }
            set {
                this.importeLetraField = value;
            }
        }
        
        public int Id_TipoFormaPago {
            get {
                return this.id_TipoFormaPagoField;
            }
            set {
                this.id_TipoFormaPagoField = value;
            }
        }
        
        /// <summary>
        /// Id_Folio is a Guid and Folio is an int; each is serialized on its own, so setting one
        /// does not fill the other.
        /// </summary>
        [global::System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public System.Nullable<System.Guid> Id_Folio {
            get {
                return this.id_FolioField;
            }
            set {
                this.id_FolioField = value;
            }
        }
        
        public int Id_TipoCFDI {
            get {
                return this.id_TipoCFDIField;
            }
            set {
                this.id_TipoCFDIField = value;
            }
        }
        
        public int Id_Moneda {
            get {
                return this.id_MonedaField;
            }
            set {
                this.id_MonedaField = value;
            }
        }
        
        /// <summary>
        /// A plain bool has no absent state: false is sent both when the caller chose false and
        /// when the property was never set.
        /// </summary>
        public bool Bit_Pagada {
            get {
                return this.bit_PagadaField;
            }
            set {
                this.bit_PagadaField = value;
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public System.Nullable<int> Folio {
            get {
                return this.folioField;
            }
            set {
                this.folioField = value;
            }
        }
        
        public string FormaPagoTexto {
            get {
                return this.formaPagoTextoField;
            }
            set {
                this.formaPagoTextoField = value;
            }
        }
        
        public string ComentarioConcepto {
            get {
                return this.comentarioConceptoField;
            }
            set {
                this.comentarioConceptoField = value;
            }
        }
        
        public string Id_tickets_Lista {
            get {
                return this.id_tickets_ListaField;
            }
            set {
                this.id_tickets_ListaField = value;
            }
        }
        
        public string Id_tickets_HASH {
            get {
                return this.id_tickets_HASHField;
            }
            set {
                this.id_tickets_HASHField = value;
            }
        }
        
        public string NumeroCliente {
            get {
                return this.numeroClienteField;
            }
            set {
                this.numeroClienteField = value;
            }
        }
        
        public string NumeroOrden {
            get {
                return this.numeroOrdenField;
            }
            set {
                this.numeroOrdenField = value;
            }
        }
        
        public string NumeroProveedor {
            get {
                return this.numeroProveedorField;
            }
            set {
                this.numeroProveedorField = value;
            }
        }
        
        public string NombreAgenteVentas {
            get {
                return this.nombreAgenteVentasField;
            }
            set {
                this.nombreAgenteVentasField = value;
            }
        }
        
        public string NombreComprador {
            get {
                return this.nombreCompradorField;
            }
            set {
                this.nombreCompradorField = value;
            }
        }
        
        public string NombreComercial {
            get {
                return this.nombreComercialField;
            }
            set {
                this.nombreComercialField = value;
            }
        }
        
        public string Observaciones {
            get {
                return this.observacionesField;
            }
            set {
                this.observacionesField = value;
            }
        }
    }
    
    /// <summary>
    /// One entry of a cancellation receipt, pairing a UUID with its Cancelado status; UUID is a
    /// value type, so its element is present in every serialized entry.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")]
    [global::System.SerializableAttribute()]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class ComprobanteCancelado {
        
        private System.Guid uUIDField;
        
        private CFDLib.CFDIInvoiceOne.EnumCancelado canceladoField;
        
        public System.Guid UUID {
            get {
                return this.uUIDField;
            }
            set {
                this.uUIDField = value;
            }
        }
        
        public CFDLib.CFDIInvoiceOne.EnumCancelado Cancelado {
            get {
                return this.canceladoField;
            }
            set {
                this.canceladoField = value;
            }
        }
    }
    
    /// <summary>
    /// Cancellation result holding a receipt string and one ComprobanteCancelado per document. By
    /// default the array becomes a ComprobantesCancelado wrapper with one ComprobanteCancelado
    /// child per item, e.g. two items give two children; a null array is omitted, an empty one
    /// gives an empty wrapper.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")]
    [global::System.SerializableAttribute()]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class IOAcuseCancelacion {
        
        private string xmlAcuseField;
        
        private CFDLib.CFDIInvoiceOne.ComprobanteCancelado[] comprobantesCanceladoField;
        
        /// <summary>
        /// Kept as a string, so any XML inside is escaped as text when serialized and has to be
        /// parsed separately by whoever reads it.
        /// </summary>
        public string XmlAcuse {
            get {
                return this.xmlAcuseField;
            }
            set {
                this.xmlAcuseField = value;
            }
        }
        
        public CFDLib.CFDIInvoiceOne.ComprobanteCancelado[] ComprobantesCancelado {
            get {
                return this.comprobantesCanceladoField;
            }
            set {
                this.comprobantesCanceladoField = value;
            }
        }
    }
    
    /// <summary>
    /// Two XML documents carried as strings, Xml and XmlAcuse; since every completion class here
    /// exposes this type as Result, handlers for the test and production operations can share the
    /// same handling code.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")]
    [global::System.SerializableAttribute()]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class IOAcuseTimbradoCfdi {
        
        private string xmlField;
        
        private string xmlAcuseField;
        
        public string Xml {
            get {
                return this.xmlField;
            }
            set {
                this.xmlField = value;
            }
        }
        
        public string XmlAcuse {
            get {
                return this.xmlAcuseField;
            }
            set {
                this.xmlAcuseField = value;
            }
        }
    }
    
    /// <summary>
    /// Counters grouped by environment, a total and consumed pair for Produccion and one for
    /// Pruebas, held as independent ints with no relation enforced between them.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")]
    [global::System.SerializableAttribute()]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class InfoIntegrador {
        
        private int produccion_FoliosTotalField;
        
        private int produccion_FoliosConsumidosField;
        
        private int pruebas_FoliosTotalField;
        
        private int pruebas_FoliosConsumidosField;
        
        /// <summary>
        /// Held as text rather than DateTime, so no date parsing or time-zone conversion happens on
        /// deserialization and the service's format is kept as sent.
        /// </summary>
        private string fechaConsultaField;
        
        public int Produccion_FoliosTotal {
            get {
                return this.produccion_FoliosTotalField;
            }
            set {
                this.produccion_FoliosTotalField = value;
            }
        }
        
        public int Produccion_FoliosConsumidos {
            get {
                return this.produccion_FoliosConsumidosField;
            }
            set {
                this.produccion_FoliosConsumidosField = value;
            }
        }
        
        public int Pruebas_FoliosTotal {
            get {
                return this.pruebas_FoliosTotalField;
            }
            set {
                this.pruebas_FoliosTotalField = value;
            }
        }
        
        public int Pruebas_FoliosConsumidos {
            get {
                return this.pruebas_FoliosConsumidosField;
            }
            set {
                this.pruebas_FoliosConsumidosField = value;
            }
        }
        
        public string FechaConsulta {
            get {
                return this.fechaConsultaField;
            }
            set {
                this.fechaConsultaField = value;
            }
        }
    }
    
    /// <summary>
    /// Hands the outcome of an asynchronous call to a completion handler; the constructor is
    /// internal, so only code in this assembly can create one, and the error, cancellation flag and
    /// user state go to the base class.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    public class ObtenerTFDCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        /// <summary>
        /// Raw return values of the finished call; Result reads only index 0.
        /// </summary>
        private object[] results;
        
        internal ObtenerTFDCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            // Stores the array reference as given, without copying it.
            this.results = results;
        }

        /// <summary>
        /// The check comes before the cast on purpose: RaiseExceptionIfNecessary throws a
        /// TargetInvocationException wrapping Error when the call failed and an
        /// InvalidOperationException when it was cancelled, so the array is read only for a
        /// completed call.
        /// </summary>
        public CFDLib.CFDIInvoiceOne.IOAcuseTimbradoCfdi Result {
            get {
                this.RaiseExceptionIfNecessary();
                // The cast assumes the first element is an IOAcuseTimbradoCfdi or null; a null
                // element yields a null Result rather than an exception.
                return ((CFDLib.CFDIInvoiceOne.IOAcuseTimbradoCfdi)(this.results[0]));
            }
        }
    }
    
    /// <summary>
    /// Same shape as ObtenerTFDCompletedEventArgs but for the Prueba operation, with the same
    /// Result type.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    public class ObtenerTFDPruebaCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        
        internal ObtenerTFDPruebaCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <summary>
        /// Reading Result in a handler for a failed or cancelled call throws, so a handler that
        /// wants to avoid the exception should test Error and Cancelled first.
        /// </summary>
        public CFDLib.CFDIInvoiceOne.IOAcuseTimbradoCfdi Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((CFDLib.CFDIInvoiceOne.IOAcuseTimbradoCfdi)(this.results[0]));
            }
        }
    }
    
    /// <summary>
    /// Header sent with requests; deriving from SoapHeader lets the web services runtime place it
    /// in the envelope's Header section, and XmlRoot with IsNullable=false keeps a null header from
    /// being written as a nil element.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")]
    [global::System.SerializableAttribute()]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [global::System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public class SoapHeaderAplicativoGratuito : global::System.Web.Services.Protocols.SoapHeader {
        
        private System.Guid id_TicketAplicativoGratuitoField;
        
        private System.Guid id_TokenField;
        
        /// <summary>
        /// FechaCreacion and FechaExpira are plain longs with no conversion here, so their unit and
        /// reference point are whatever caller and service agree on.
        /// </summary>
        private long fechaCreacionField;
        
        private long fechaExpiraField;
        
        /// <summary>
        /// Nested object serialized as an InfoCfdi child element holding AppInfoCfdi's members;
        /// when null it is left out and the header carries only the identifiers and the two longs.
        /// </summary>
        private CFDLib.CFDIInvoiceOne.AppInfoCfdi infoCfdiField;
        
        private global::System.Xml.XmlAttribute[] anyAttrField;
        
        public System.Guid Id_TicketAplicativoGratuito {
            get {
                return this.id_TicketAplicativoGratuitoField;
            }
            set {
                this.id_TicketAplicativoGratuitoField = value;
            }
        }
        
        public System.Guid Id_Token {
            get {
                return this.id_TokenField;
            }
            set {
                this.id_TokenField = value;
            }
        }
        
        public long FechaCreacion {
            get {
                return this.fechaCreacionField;
            }
            set {
                this.fechaCreacionField = value;
            }
        }
        
        public long FechaExpira {
            get {
                return this.fechaExpiraField;
            }
            set {
                this.fechaExpiraField = value;
            }
        }
        
        public CFDLib.CFDIInvoiceOne.AppInfoCfdi InfoCfdi {
            get {
                return this.infoCfdiField;
            }
            set {
                this.infoCfdiField = value;
            }
        }
        
        /// <summary>
        /// XmlAnyAttribute gathers attributes on the header element that match no other member when
        /// reading and writes them back when serializing, so unrecognized attributes survive a
        /// round trip.
        /// </summary>
        [global::System.Xml.Serialization.XmlAnyAttributeAttribute()]
        public global::System.Xml.XmlAttribute[] AnyAttr {
            get {
                return this.anyAttrField;
            }
            set {
                this.anyAttrField = value;
            }
        }
    }
    
    /// <summary>
    /// Completion arguments for the ObtenerCFDI operation, built and read the same way as the TFD
    /// variants.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    public class ObtenerCFDICompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        
        internal ObtenerCFDICompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <summary>
        /// As in the other completion classes, an exception from the call surfaces when Result is
        /// read, not when the event is raised.
        /// </summary>
        public CFDLib.CFDIInvoiceOne.IOAcuseTimbradoCfdi Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((CFDLib.CFDIInvoiceOne.IOAcuseTimbradoCfdi)(this.results[0]));
            }
        }
    }
    
    /// <summary>
    /// Completion arguments for the Prueba variant of ObtenerCFDI; handlers can reuse ObtenerCFDI
    /// code because Result has the same type.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    public class ObtenerCFDIPruebaCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        
        internal ObtenerCFDIPruebaCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            // Keeps the caller's array reference, so the handler sees the same array object the
            // finished call produced.
            this.results = results;
        }

        /// <summary>
        /// Throws on failure or cancellation before casting the first result, as in the other three
        /// completion classes.
        /// </summary>
        public CFDLib.CFDIInvoiceOne.IOAcuseTimbradoCfdi Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((CFDLib.CFDIInvoiceOne.IOAcuseTimbradoCfdi)(this.results[0]));
            }
        }
    }
}
