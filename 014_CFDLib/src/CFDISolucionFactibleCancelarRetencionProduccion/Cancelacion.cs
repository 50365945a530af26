/*
 * Acts as a SOAP 1.1 client for a cancellation service, built on SoapHttpClientProtocol. Each
 * remote operation comes in three parts. There is a blocking method that runs Invoke and casts the
 * first reply element, and a pair of async methods that start InvokeAsync with an optional user
 * token. A private completion handler then turns the framework's InvokeCompletedEventArgs into
 * that operation's own event. The endpoint is read from the settings object at construction. The
 * Url and UseDefaultCredentials overrides share one flag that decides whether default credentials
 * are turned off automatically when the endpoint changes.
 */
namespace CFDLib.CFDISolucionFactibleCancelarRetencionProduccion {
    using global::System;
    using global::System.ComponentModel;
    using global::System.Diagnostics;
    using global::System.Web.Services;
    using global::System.Web.Services.Protocols;
    using global::System.Xml.Serialization;
    using global::CFDLib.CFDISolucionFactibleCancelarRetencionTest;
    
    
    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.Web.Services.WebServiceBindingAttribute(Name="CancelacionSoap11Binding", Namespace="http://ws.cfdi.solucionfactible.com")]
    public partial class Cancelacion : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// Each callback field is created on the first async call of its operation and reused
        /// afterwards, so repeated calls do not allocate a new delegate.
        /// </summary>
        private System.Threading.SendOrPostCallback getStatusCancelacionAsincronaOperationCompleted;
        
        private System.Threading.SendOrPostCallback cancelarSectorPrimarioOperationCompleted;

        private System.Threading.SendOrPostCallback enviarSolicitudCancelacionAsincronoOperationCompleted;

        private System.Threading.SendOrPostCallback cancelarOperationCompleted;

        private System.Threading.SendOrPostCallback enviarSolicitudCancelacionOperationCompleted;
        
        private System.Threading.SendOrPostCallback cancelarAsincronoOperationCompleted;
        
        /// <summary>
        /// True once credentials count as chosen: either set by a caller, or fixed by the
        /// constructor for a non-matching endpoint. While it is false, the Url setter may turn
        /// default credentials off.
        /// </summary>
        private bool useDefaultCredentialsSetExplicitly;
        
        /// <remarks/>
        public Cancelacion() {
            // Assigns through the Url override rather than base.Url, so the local-endpoint test in
            // its setter also runs for the initial value.
            this.Url = global::CFDLib.Properties.Settings.a().CFDLib_CFDISolucionFactibleCancelarRetencionProduccion_Cancelacion;
            // A matching endpoint needs port 1024 or higher plus the host test in
            // IsLocalFileSystemWebService. For example, a matching host on port 8080 takes this
            // branch, but the same host on port 80 does not.
            if ((this.IsLocalFileSystemWebService(this.Url) == true)) {
                this.UseDefaultCredentials = true;
                // Must come after the assignment above. The UseDefaultCredentials override has
                // just set the flag to true, and resetting it marks the choice as automatic so a
                // later Url change can undo it.
                this.useDefaultCredentialsSetExplicitly = false;
            }
            else {
                // For any other endpoint the credential setting is treated as fixed, so later Url
                // changes never alter it.
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }
        
        /// <remarks/>
        public new string Url {
            get {
                return base.Url;
            }
            set {
                // Default credentials are dropped only when all three conditions hold: the current
                // URL matches, nobody set credentials explicitly, and the new URL does not match.
                // Moving from a matching host on port 8080 to one on port 443 turns them off,
                // while moving to another matching URL keeps them.
                if ((((this.IsLocalFileSystemWebService(base.Url) == true) 
                            && (this.useDefaultCredentialsSetExplicitly == false)) 
                            && (this.IsLocalFileSystemWebService(value) == false))) {
                    // Writes the base property directly so the explicit flag stays false, unlike
                    // assigning through the override.
                    base.UseDefaultCredentials = false;
                }
                // The test above reads base.Url before this line replaces it. Swapping the order
                // would compare the new value with itself.
                base.Url = value;
            }
        }
        
        /// <remarks/>
        public new bool UseDefaultCredentials {
            get {
                return base.UseDefaultCredentials;
            }
            set {
                base.UseDefaultCredentials = value;
                // Any caller assignment, even of the current value, counts as explicit and stops
                // the Url setter from changing credentials afterwards.
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }
        
        /// <remarks/>
        public event getStatusCancelacionAsincronaCompletedEventHandler getStatusCancelacionAsincronaCompleted;
        
        /// <remarks/>
        public event cancelarSectorPrimarioCompletedEventHandler cancelarSectorPrimarioCompleted;

        /// <remarks/>
        public event enviarSolicitudCancelacionAsincronoCompletedEventHandler enviarSolicitudCancelacionAsincronoCompleted;

        /// <remarks/>
        public event cancelarCompletedEventHandler cancelarCompleted;

        /// <remarks/>
        public event enviarSolicitudCancelacionCompletedEventHandler enviarSolicitudCancelacionCompleted;
        
        /// <remarks/>
        public event cancelarAsincronoCompletedEventHandler cancelarAsincronoCompleted;
        
        /// <remarks/>
        [global::System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:getStatusCancelacionAsincrona", RequestNamespace="http://ws.cfdi.solucionfactible.com", ResponseNamespace="http://ws.cfdi.solucionfactible.com", Use=global::System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=global::System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("return", IsNullable=true)]
        public StatusCancelacionResponse getStatusCancelacionAsincrona([System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] string usuario, [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] string password, [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] string transactionId, [System.Xml.Serialization.XmlElementAttribute("properties", IsNullable=true)] KeyValue[] properties) {
            // Invoke takes its first argument as the name of the proxy method whose SOAP
            // attributes describe the request. It serializes the object array in this order as the
            // wrapped request, blocks until the reply arrives and throws on a SOAP fault.
            object[] results = this.Invoke(global::h.a(1650505218), new object[] {
                        usuario,
                        password,
                        transactionId,
                        properties});
            // The reply element is declared nullable, so a null response is passed straight back
            // to the caller.
            return ((StatusCancelacionResponse)(results[0]));
        }
        
        /// <remarks/>
        public void getStatusCancelacionAsincronaAsync(string usuario, string password, string transactionId, KeyValue[] properties) {
            // Delegates with a null userState, which comes back unchanged in the completion
            // event's UserState.
            this.getStatusCancelacionAsincronaAsync(usuario, password, transactionId, properties, null);
        }
        
        /// <remarks/>
        public void getStatusCancelacionAsincronaAsync(string usuario, string password, string transactionId, KeyValue[] properties, object userState) {
            // The delegate is built once per proxy instance and reused by every later call of this
            // operation.
            if ((this.getStatusCancelacionAsincronaOperationCompleted == null)) {
                this.getStatusCancelacionAsincronaOperationCompleted = new System.Threading.SendOrPostCallback(this.OngetStatusCancelacionAsincronaOperationCompleted);
            }
            // Returns at once. When the call ends, the framework posts its outcome to the callback
            // above, carrying userState along unchanged.
            this.InvokeAsync(global::h.a(1650505218), new object[] {
                        usuario,
                        password,
                        transactionId,
                        properties}, this.getStatusCancelacionAsincronaOperationCompleted, userState);
        }
        
        /// <summary>
        /// Runs after success, failure or cancellation alike. arg is the framework's
        /// InvokeCompletedEventArgs for this call.
        /// </summary>
        private void OngetStatusCancelacionAsincronaOperationCompleted(object arg) {
            // With no subscribers, the outcome, including any error, is dropped without notice.
            if ((this.getStatusCancelacionAsincronaCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results, Error, Cancelled and UserState are handed unchanged to the
                // operation-specific event args.
                this.getStatusCancelacionAsincronaCompleted(this, new getStatusCancelacionAsincronaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [global::System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:cancelarSectorPrimario", RequestNamespace="http://ws.cfdi.solucionfactible.com", ResponseNamespace="http://ws.cfdi.solucionfactible.com", Use=global::System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=global::System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("return", IsNullable=true)]
        public StatusCancelacionResponse cancelarSectorPrimario([System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] string usuario, [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] string password, [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] string uuid) {
            // Unlike the other operations, this one sends just the credentials and a single uuid,
            // with no properties array.
            object[] results = this.Invoke(global::h.a(1650505318), new object[] {
                        usuario,
                        password,
                        uuid});
            // The three array entries must keep the parameter order above, because the request
            // elements are written in that order.
            return ((StatusCancelacionResponse)(results[0]));
        }
        
        /// <remarks/>
        public void cancelarSectorPrimarioAsync(string usuario, string password, string uuid) {
            this.cancelarSectorPrimarioAsync(usuario, password, uuid, null);
        }
        
        /// <remarks/>
        public void cancelarSectorPrimarioAsync(string usuario, string password, string uuid, object userState) {
            if ((this.cancelarSectorPrimarioOperationCompleted == null)) {
                this.cancelarSectorPrimarioOperationCompleted = new System.Threading.SendOrPostCallback(this.OncancelarSectorPrimarioOperationCompleted);
            }
            // Passes the same h.a argument as the blocking call above, so both paths describe the
            // same request. Change them together.
            this.InvokeAsync(global::h.a(1650505318), new object[] {
                        usuario,
                        password,
                        uuid}, this.cancelarSectorPrimarioOperationCompleted, userState);
        }
        
        private void OncancelarSectorPrimarioOperationCompleted(object arg) {
            // Checked before the cast, so an unsubscribed proxy never touches the framework's args
            // object.
            if ((this.cancelarSectorPrimarioCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.cancelarSectorPrimarioCompleted(this, new cancelarSectorPrimarioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [global::System.Web.Services.Protocols.SoapDocumentMethod("urn:enviarSolicitudCancelacionAsincrono", RequestNamespace="http://ws.cfdi.solucionfactible.com", ResponseNamespace="http://ws.cfdi.solucionfactible.com", Use=global::System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=global::System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElement("return", IsNullable=true)]
        public CancelacionAsincronoResponse enviarSolicitudCancelacionAsincrono([System.Xml.Serialization.XmlElement(IsNullable=true)] string usuario, [System.Xml.Serialization.XmlElement(IsNullable=true)] string password, [System.Xml.Serialization.XmlElement(DataType="base64Binary", IsNullable=true)] byte[] solicitud, [System.Xml.Serialization.XmlElement(IsNullable=true)] string emailNotifica, [System.Xml.Serialization.XmlElement("properties", IsNullable=true)] KeyValue[] properties) {
            // solicitud is sent as base64Binary per its XmlElement attribute. The reply is read as
            // CancelacionAsincronoResponse rather than StatusCancelacionResponse.
            object[] results = this.Invoke(global::h.a(1650505283), new object[] {
                        usuario,
                        password,
                        solicitud,
                        emailNotifica,
                        properties});
            // The cast must match the return type; a reply of any other type throws
            // InvalidCastException here.
            return ((CancelacionAsincronoResponse)(results[0]));
        }
        
        /// <remarks/>
        public void enviarSolicitudCancelacionAsincronoAsync(string usuario, string password, byte[] solicitud, string emailNotifica, KeyValue[] properties) {
            // Omitting userState is the same as passing null.
            this.enviarSolicitudCancelacionAsincronoAsync(usuario, password, solicitud, emailNotifica, properties, null);
        }
        
        /// <remarks/>
        public void enviarSolicitudCancelacionAsincronoAsync(string usuario, string password, byte[] solicitud, string emailNotifica, KeyValue[] properties, object userState) {
            if ((this.enviarSolicitudCancelacionAsincronoOperationCompleted == null)) {
                this.enviarSolicitudCancelacionAsincronoOperationCompleted = new System.Threading.SendOrPostCallback(this.OnenviarSolicitudCancelacionAsincronoOperationCompleted);
            }
            // The five arguments must stay in the same order as in the blocking call, since both
            // use the same method description.
            this.InvokeAsync(global::h.a(1650505283), new object[] {
                        usuario,
                        password,
                        solicitud,
                        emailNotifica,
                        properties}, this.enviarSolicitudCancelacionAsincronoOperationCompleted, userState);
        }
        
        private void OnenviarSolicitudCancelacionAsincronoOperationCompleted(object arg) {
            if ((this.enviarSolicitudCancelacionAsincronoCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Forwards the raw outcome to the enviarSolicitudCancelacionAsincronoCompleted
                // event.
                this.enviarSolicitudCancelacionAsincronoCompleted(this, new enviarSolicitudCancelacionAsincronoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [global::System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:cancelar", RequestNamespace="http://ws.cfdi.solucionfactible.com", ResponseNamespace="http://ws.cfdi.solucionfactible.com", Use=global::System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=global::System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("return", IsNullable=true)]
        public StatusCancelacionResponse cancelar([System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] string usuario, [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] string password, [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] string rfcEmisor, [System.Xml.Serialization.XmlElementAttribute("uuids", IsNullable=true)] string[] uuids, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary", IsNullable=true)] byte[] derCertCSD, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary", IsNullable=true)] byte[] derKeyCSD, [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] string contrasenaCSD, [System.Xml.Serialization.XmlElementAttribute("properties", IsNullable=true)] KeyValue[] properties) {
            // Sends eight arguments in declaration order. Each uuids entry becomes a repeated
            // element, and the certificate and key bytes are encoded as base64.
            object[] results = this.Invoke(global::h.a(1650505451), new object[] {
                        usuario,
                        password,
                        rfcEmisor,
                        uuids,
                        derCertCSD,
                        derKeyCSD,
                        contrasenaCSD,
                        properties});
            return ((StatusCancelacionResponse)(results[0]));
        }

        /// <remarks/>
        public void cancelarAsync(string usuario, string password, string rfcEmisor, string[] uuids, byte[] derCertCSD, byte[] derKeyCSD, string contrasenaCSD, KeyValue[] properties) {
            // Forwards every argument unchanged, adding a null userState.
            this.cancelarAsync(usuario, password, rfcEmisor, uuids, derCertCSD, derKeyCSD, contrasenaCSD, properties, null);
        }
        
        /// <remarks/>
        public void cancelarAsync(string usuario, string password, string rfcEmisor, string[] uuids, byte[] derCertCSD, byte[] derKeyCSD, string contrasenaCSD, KeyValue[] properties, object userState) {
            // Lazily creates the shared completion callback for cancelar calls.
            if ((this.cancelarOperationCompleted == null)) {
                this.cancelarOperationCompleted = new System.Threading.SendOrPostCallback(this.OncancelarOperationCompleted);
            }
            // Uses the same h.a argument and argument order as the blocking cancelar call.
            this.InvokeAsync(global::h.a(1650505451), new object[] {
                        usuario,
                        password,
                        rfcEmisor,
                        uuids,
                        derCertCSD,
                        derKeyCSD,
                        contrasenaCSD,
                        properties}, this.cancelarOperationCompleted, userState);
        }
        
        private void OncancelarOperationCompleted(object arg) {
            if ((this.cancelarCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The raw results array reaches cancelarCompletedEventArgs unchanged; any error
                // stays in Error for the handler to inspect.
                this.cancelarCompleted(this, new cancelarCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [global::System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:enviarSolicitudCancelacion", RequestNamespace="http://ws.cfdi.solucionfactible.com", ResponseNamespace="http://ws.cfdi.solucionfactible.com", Use=global::System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=global::System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElement("return", IsNullable=true)]
        public StatusCancelacionResponse enviarSolicitudCancelacion([System.Xml.Serialization.XmlElement(IsNullable=true)] string usuario, [System.Xml.Serialization.XmlElement(IsNullable=true)] string password, [System.Xml.Serialization.XmlElement(DataType="base64Binary", IsNullable=true)] byte[] solicitud, [System.Xml.Serialization.XmlElement("properties", IsNullable=true)] KeyValue[] properties) {
            // Takes a request already encoded as bytes, sent as base64, plus the credentials and
            // optional properties. It returns the status type rather than the
            // asynchronous-response type.
            object[] results = this.Invoke(global::h.a(1650505434), new object[] {
                        usuario,
                        password,
                        solicitud,
                        properties});
            return ((StatusCancelacionResponse)(results[0]));
        }
        
        /// <remarks/>
        public void enviarSolicitudCancelacionAsync(string usuario, string password, byte[] solicitud, KeyValue[] properties) {
            // A null userState is supplied so the completion event still fires, just without a
            // caller token.
            this.enviarSolicitudCancelacionAsync(usuario, password, solicitud, properties, null);
        }
        
        /// <remarks/>
        public void enviarSolicitudCancelacionAsync(string usuario, string password, byte[] solicitud, KeyValue[] properties, object userState) {
            if ((this.enviarSolicitudCancelacionOperationCompleted == null)) {
                this.enviarSolicitudCancelacionOperationCompleted = new System.Threading.SendOrPostCallback(this.OnenviarSolicitudCancelacionOperationCompleted);
            }
            // Same method name argument as the blocking call; the four values keep their declared
            // order.
            this.InvokeAsync(global::h.a(1650505434), new object[] {
                        usuario,
                        password,
                        solicitud,
                        properties}, this.enviarSolicitudCancelacionOperationCompleted, userState);
        }
        
        private void OnenviarSolicitudCancelacionOperationCompleted(object arg) {
            if ((this.enviarSolicitudCancelacionCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The args type raised here is resolved by name from this namespace or the
                // imported test namespace.
                this.enviarSolicitudCancelacionCompleted(this, new enviarSolicitudCancelacionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [global::System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:cancelarAsincrono", RequestNamespace="http://ws.cfdi.solucionfactible.com", ResponseNamespace="http://ws.cfdi.solucionfactible.com", Use=global::System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=global::System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElement("return", IsNullable=true)]
        public CancelacionAsincronoResponse cancelarAsincrono([System.Xml.Serialization.XmlElement(IsNullable=true)] string usuario, [System.Xml.Serialization.XmlElement(IsNullable=true)] string password, [System.Xml.Serialization.XmlElement(IsNullable=true)] string uuid, [System.Xml.Serialization.XmlElement(IsNullable=true)] string rfcEmisor, [System.Xml.Serialization.XmlElement(IsNullable=true)] string emailNotifica, [System.Xml.Serialization.XmlElement(DataType="base64Binary", IsNullable=true)] byte[] csdCer, [System.Xml.Serialization.XmlElement(DataType="base64Binary", IsNullable=true)] byte[] csdKey, [System.Xml.Serialization.XmlElement(IsNullable=true)] string csdPassword, [System.Xml.Serialization.XmlElement("properties", IsNullable=true)] KeyValue[] properties) {
            // Nine arguments in declaration order. csdCer and csdKey are encoded as base64, and
            // every other value is sent as a nullable element.
            object[] results = this.Invoke(global::h.a(1650504093), new object[] {
                        usuario,
                        password,
                        uuid,
                        rfcEmisor,
                        emailNotifica,
                        csdCer,
                        csdKey,
                        csdPassword,
                        properties});
            // Returns the asynchronous-response type, not the status type used by cancelar.
            return ((CancelacionAsincronoResponse)(results[0]));
        }
        
        /// <remarks/>
        public void cancelarAsincronoAsync(string usuario, string password, string uuid, string rfcEmisor, string emailNotifica, byte[] csdCer, byte[] csdKey, string csdPassword, KeyValue[] properties) {
            // Adds a null userState and defers to the full overload.
            this.cancelarAsincronoAsync(usuario, password, uuid, rfcEmisor, emailNotifica, csdCer, csdKey, csdPassword, properties, null);
        }
        
        /// <remarks/>
        public void cancelarAsincronoAsync(string usuario, string password, string uuid, string rfcEmisor, string emailNotifica, byte[] csdCer, byte[] csdKey, string csdPassword, KeyValue[] properties, object userState) {
            if ((this.cancelarAsincronoOperationCompleted == null)) {
                this.cancelarAsincronoOperationCompleted = new System.Threading.SendOrPostCallback(this.OncancelarAsincronoOperationCompleted);
            }
            // Keep this argument list in step with cancelarAsincrono above: the same order and the
            // same h.a argument.
            this.InvokeAsync(global::h.a(1650504093), new object[] {
                        usuario,
                        password,
                        uuid,
                        rfcEmisor,
                        emailNotifica,
                        csdCer,
                        csdKey,
                        csdPassword,
                        properties}, this.cancelarAsincronoOperationCompleted, userState);
        }
        
        private void OncancelarAsincronoOperationCompleted(object arg) {
            // Raises cancelarAsincronoCompleted only when a handler is attached; otherwise the
            // outcome is discarded.
            if ((this.cancelarAsincronoCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.cancelarAsincronoCompleted(this, new cancelarAsincronoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        public new void CancelAsync(object userState) {
            // Hides the base member but only forwards to it. It cancels the pending async call
            // that was started with the same userState object.
            base.CancelAsync(userState);
        }
        
        /// <summary>
        /// Decides whether a URL counts as a local endpoint. The constructor and Url setter use
        /// this to switch default credentials on or off.
        /// </summary>
        private bool IsLocalFileSystemWebService(string url) {
            if (((url == null) 
                        || (url == string.Empty))) {
                // Null or empty never matches, so an unset URL can never trigger the credential
                // change in the Url setter.
                return false;
            }
            // A non-empty value that is not an absolute URI makes this constructor throw
            // UriFormatException, which propagates out of the Url setter or the constructor.
            System.Uri wsUri = new System.Uri(url);
            // Ports below 1024 never match. This includes a URL with no explicit port, which takes
            // its scheme's default such as 80 or 443.
            if ((wsUri.Port >= 1024)) {
                // The host is compared with the h.a value using OrdinalIgnoreCase, so letter case
                // in the URL's host does not affect the result.
                if ((string.Compare(wsUri.Host, global::h.a(1650523008), System.StringComparison.OrdinalIgnoreCase) == 0)) {
                    return true;
                }
            }
            return false;
        }
    }
}
