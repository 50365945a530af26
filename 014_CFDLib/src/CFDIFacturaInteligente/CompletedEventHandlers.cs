using System;
using System.ComponentModel;

namespace CFDLib.CFDIFacturaInteligente
{
    public delegate void TimbrarCFDIPruebaCompletedEventHandler(object sender, TimbrarCFDIPruebaCompletedEventArgs e);

    public class TimbrarCFDIPruebaCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal TimbrarCFDIPruebaCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public string[] Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((string[])(this.results[0]));
            }
        }
    }

    public delegate void TimbrarCFDCompletedEventHandler(object sender, TimbrarCFDCompletedEventArgs e);

    public class TimbrarCFDCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal TimbrarCFDCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public string[] Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((string[])(this.results[0]));
            }
        }
    }

    public delegate void CancelarCFDICompletedEventHandler(object sender, CancelarCFDICompletedEventArgs e);

    public class CancelarCFDICompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal CancelarCFDICompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public string[] Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((string[])(this.results[0]));
            }
        }
    }

    public delegate void ConfirmarRecepcionCompletedEventHandler(object sender, ConfirmarRecepcionCompletedEventArgs e);

    public class ConfirmarRecepcionCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal ConfirmarRecepcionCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public string[] Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((string[])(this.results[0]));
            }
        }
    }

    public delegate void ObtenerXMLCompletedEventHandler(object sender, ObtenerXMLCompletedEventArgs e);

    public class ObtenerXMLCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal ObtenerXMLCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public string[] Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((string[])(this.results[0]));
            }
        }
    }

    public delegate void ObtenerAcuseEnvioCompletedEventHandler(object sender, ObtenerAcuseEnvioCompletedEventArgs e);

    public class ObtenerAcuseEnvioCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal ObtenerAcuseEnvioCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public string[] Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((string[])(this.results[0]));
            }
        }
    }

    public delegate void ObtenerAcuseCancelacionCompletedEventHandler(object sender, ObtenerAcuseCancelacionCompletedEventArgs e);

    public class ObtenerAcuseCancelacionCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal ObtenerAcuseCancelacionCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public string[] Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((string[])(this.results[0]));
            }
        }
    }

    public delegate void CambiarPasswordCompletedEventHandler(object sender, CambiarPasswordCompletedEventArgs e);

    public class CambiarPasswordCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal CambiarPasswordCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public string[] Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((string[])(this.results[0]));
            }
        }
    }

    public delegate void ConsultarComplementoTimbreCompletedEventHandler(object sender, ConsultarComplementoTimbreCompletedEventArgs e);

    public class ConsultarComplementoTimbreCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal ConsultarComplementoTimbreCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public string[] Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((string[])(this.results[0]));
            }
        }
    }

    public delegate void ConsultarTimbrePorReferenciaCompletedEventHandler(object sender, ConsultarTimbrePorReferenciaCompletedEventArgs e);

    public class ConsultarTimbrePorReferenciaCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal ConsultarTimbrePorReferenciaCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public string[] Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((string[])(this.results[0]));
            }
        }
    }

    public delegate void ConsultarEstadoComprobanteCompletedEventHandler(object sender, ConsultarEstadoComprobanteCompletedEventArgs e);

    public class ConsultarEstadoComprobanteCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal ConsultarEstadoComprobanteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public string[] Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((string[])(this.results[0]));
            }
        }
    }

    public delegate void ConsultarCreditosCompletedEventHandler(object sender, ConsultarCreditosCompletedEventArgs e);

    public class ConsultarCreditosCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal ConsultarCreditosCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public string[] Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((string[])(this.results[0]));
            }
        }
    }
}
