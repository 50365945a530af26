using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace CFDLib.CFDISolucionFactibleCancelarRetencionTest
{
    /// <remarks/>
    [GeneratedCode("System.Xml", "4.8.3761.0")]
    [Serializable]
    [DebuggerStepThrough]
    [XmlType(Namespace = "http://ws.cfdi.solucionfactible.com/xsd")]
    public class StatusCancelacionResponse
    {

        private byte[] acuseSatField;

        private string mensajeField;

        private int statusField;

        private bool statusFieldSpecified;

        /// <remarks/>
        [XmlElement(DataType = "base64Binary", IsNullable = true)]
        public byte[] acuseSat
        {
            get
            {
                return this.acuseSatField;
            }
            set
            {
                this.acuseSatField = value;
            }
        }

        /// <remarks/>
        [XmlElement(IsNullable = true)]
        public string mensaje
        {
            get
            {
                return this.mensajeField;
            }
            set
            {
                this.mensajeField = value;
            }
        }

        /// <remarks/>
        public int status
        {
            get
            {
                return this.statusField;
            }
            set
            {
                this.statusField = value;
            }
        }

        /// <remarks/>
        [XmlIgnore]
        public bool statusSpecified
        {
            get
            {
                return this.statusFieldSpecified;
            }
            set
            {
                this.statusFieldSpecified = value;
            }
        }
    }
    /// <remarks/>
    [GeneratedCode("System.Web.Services", "4.8.3761.0")]
    [DebuggerStepThrough]
    public class cancelarAsincronoCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal cancelarAsincronoCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        /// <remarks/>
        public CancelacionAsincronoResponse Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((CancelacionAsincronoResponse)(this.results[0]));
            }
        }
    }
    /// <remarks/>
    [GeneratedCode("System.Web.Services", "4.8.3761.0")]
    [DebuggerStepThrough]
    public class cancelarCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal cancelarCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        /// <remarks/>
        public StatusCancelacionResponse Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((StatusCancelacionResponse)(this.results[0]));
            }
        }
    }
    /// <remarks/>
    [GeneratedCode("System.Web.Services", "4.8.3761.0")]
    [DebuggerStepThrough]
    public class cancelarSectorPrimarioCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal cancelarSectorPrimarioCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        /// <remarks/>
        public StatusCancelacionResponse Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((StatusCancelacionResponse)(this.results[0]));
            }
        }
    }
    /// <remarks/>
    [GeneratedCode("System.Web.Services", "4.8.3761.0")]
    [DebuggerStepThrough]
    public class enviarSolicitudCancelacionAsincronoCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal enviarSolicitudCancelacionAsincronoCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        /// <remarks/>
        public CancelacionAsincronoResponse Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((CancelacionAsincronoResponse)(this.results[0]));
            }
        }
    }
    /// <remarks/>
    [GeneratedCode("System.Web.Services", "4.8.3761.0")]
    [DebuggerStepThrough]
    public class enviarSolicitudCancelacionCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal enviarSolicitudCancelacionCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        /// <remarks/>
        public StatusCancelacionResponse Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((StatusCancelacionResponse)(this.results[0]));
            }
        }
    }
    /// <remarks/>
    [GeneratedCode("System.Web.Services", "4.8.3761.0")]
    [DebuggerStepThrough]
    public class getStatusCancelacionAsincronaCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal getStatusCancelacionAsincronaCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        /// <remarks/>
        public StatusCancelacionResponse Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((StatusCancelacionResponse)(this.results[0]));
            }
        }
    }
}
