/*
 * Wraps the results of asynchronous SOAP calls for the event handlers that receive them. Each
 * class keeps the raw object array handed over by a proxy's completion callback. It exposes the
 * array's first element, cast to the operation's return type, through Result. Before doing so, it
 * lets the AsyncCompletedEventArgs base rethrow any error or cancellation recorded for the call.
 */
namespace CFDLib.CFDISolucionFactible {
    using global::System;
    using global::System.ComponentModel;
    using global::System.Diagnostics;
    using global::System.Web.Services;
    using global::System.Web.Services.Protocols;
    using global::System.Xml.Serialization;
    
    
    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    public partial class timbrarCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        /// <summary>
        /// Holds the array reference exactly as passed in, and only element 0 is ever read. A
        /// failed or cancelled call never reaches the indexing, because Result throws first.
        /// </summary>
        private object[] results;
        
        /// <summary>
        /// Internal, so only code in this assembly can build it. The exception, cancelled flag and
        /// userState go to the base class, which exposes them as Error, Cancelled and UserState.
        /// </summary>
        internal timbrarCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public CFDICertificacion Result {
            get {
                // Throws InvalidOperationException if the call was cancelled, or a
                // TargetInvocationException wrapping Error if it failed. The cast below therefore
                // runs only for a completed call.
                this.RaiseExceptionIfNecessary();
                // A null reply element yields null, while an element of any other type throws
                // InvalidCastException.
                return ((CFDICertificacion)(this.results[0]));
            }
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    public partial class cancelarPorNotaCreditoCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        
        /// <summary>
        /// Same pattern as above, but the single reply element is read as the credit-note
        /// cancellation result.
        /// </summary>
        internal cancelarPorNotaCreditoCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public CFDIResultadoCertificacion Result {
            get {
                this.RaiseExceptionIfNecessary();
                // The error and cancellation check must stay ahead of the cast, or a failed call
                // would show up as an indexing or cast exception.
                return ((CFDIResultadoCertificacion)(this.results[0]));
            }
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    public partial class cancelarViaCSDAlmacenadoCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        
        internal cancelarViaCSDAlmacenadoCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public CFDICancelacion Result {
            get {
                this.RaiseExceptionIfNecessary();
                // Returns the first reply element typed as CFDICancelacion, once the base check
                // has passed.
                return ((CFDICancelacion)(this.results[0]));
            }
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    public partial class timbrarBase64CompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal timbrarBase64CompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public CFDICertificacion Result {
            get {
                this.RaiseExceptionIfNecessary();
                // Uses the same result type and error handling as the timbrar event args at the
                // top of this namespace.
                return ((CFDICertificacion)(this.results[0]));
            }
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    public partial class enviarSolicitudCancelacionCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal enviarSolicitudCancelacionCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public CFDICancelacion Result {
            get {
                this.RaiseExceptionIfNecessary();
                // Returns element 0 cast to CFDICancelacion, throwing first if the call failed or
                // was cancelled.
                return ((CFDICancelacion)(this.results[0]));
            }
        }
    }
}
