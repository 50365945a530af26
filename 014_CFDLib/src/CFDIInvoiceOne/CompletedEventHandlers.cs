using System;
using System.ComponentModel;

namespace CFDLib.CFDIInvoiceOne
{
    public delegate void ObtenerCFDICompletedEventHandler(object sender, ObtenerCFDICompletedEventArgs e);

    public delegate void ObtenerTFDCompletedEventHandler(object sender, ObtenerTFDCompletedEventArgs e);

    public delegate void ObtenerCFDIPruebaCompletedEventHandler(object sender, ObtenerCFDIPruebaCompletedEventArgs e);

    public delegate void ObtenerTFDPruebaCompletedEventHandler(object sender, ObtenerTFDPruebaCompletedEventArgs e);

    public delegate void cancelaCFDICompletedEventHandler(object sender, cancelaCFDICompletedEventArgs e);

    public class cancelaCFDICompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal cancelaCFDICompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public IOAcuseCancelacion Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((IOAcuseCancelacion)(this.results[0]));
            }
        }
    }

    public delegate void cancelaCFDI_PEMCompletedEventHandler(object sender, cancelaCFDI_PEMCompletedEventArgs e);

    public class cancelaCFDI_PEMCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal cancelaCFDI_PEMCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public IOAcuseCancelacion Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((IOAcuseCancelacion)(this.results[0]));
            }
        }
    }

    public delegate void cancelaCFDIPruebasCompletedEventHandler(object sender, cancelaCFDIPruebasCompletedEventArgs e);

    public class cancelaCFDIPruebasCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal cancelaCFDIPruebasCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public IOAcuseCancelacion Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((IOAcuseCancelacion)(this.results[0]));
            }
        }
    }

    public delegate void obtieneNumeroCertificadoPACCompletedEventHandler(object sender, obtieneNumeroCertificadoPACCompletedEventArgs e);

    public class obtieneNumeroCertificadoPACCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal obtieneNumeroCertificadoPACCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public string Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void obtieneFechaCompletedEventHandler(object sender, obtieneFechaCompletedEventArgs e);

    public class obtieneFechaCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal obtieneFechaCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public string Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }

    public delegate void recuperaComprobanteXMLCompletedEventHandler(object sender, recuperaComprobanteXMLCompletedEventArgs e);

    public class recuperaComprobanteXMLCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal recuperaComprobanteXMLCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public IOAcuseTimbradoCfdi Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((IOAcuseTimbradoCfdi)(this.results[0]));
            }
        }
    }

    public delegate void obtenerCFDIconReferenciaCompletedEventHandler(object sender, obtenerCFDIconReferenciaCompletedEventArgs e);

    public class obtenerCFDIconReferenciaCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal obtenerCFDIconReferenciaCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public IOAcuseTimbradoCfdi Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((IOAcuseTimbradoCfdi)(this.results[0]));
            }
        }
    }

    public delegate void obtenerInfoIntegradorCompletedEventHandler(object sender, obtenerInfoIntegradorCompletedEventArgs e);

    public class obtenerInfoIntegradorCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal obtenerInfoIntegradorCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public InfoIntegrador Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((InfoIntegrador)(this.results[0]));
            }
        }
    }

    public delegate void cancelaSATCompletedEventHandler(object sender, cancelaSATCompletedEventArgs e);

    public class cancelaSATCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal cancelaSATCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public IOAcuseCancelacion Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((IOAcuseCancelacion)(this.results[0]));
            }
        }
    }

    public delegate void cancelaSATPruebasCompletedEventHandler(object sender, cancelaSATPruebasCompletedEventArgs e);

    public class cancelaSATPruebasCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal cancelaSATPruebasCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public IOAcuseCancelacion Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((IOAcuseCancelacion)(this.results[0]));
            }
        }
    }
}
