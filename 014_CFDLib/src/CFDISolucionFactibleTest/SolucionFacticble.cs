using CFDLib.Properties;
using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Threading;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace CFDLib.CFDISolucionFactibleTest
{
    [WebServiceBinding(Name="TimbradoSoap11Binding", Namespace="http://timbrado.ws.cfdi.solucionfactible.com")]
    [GeneratedCode("System.Web.Services", "4.8.3761.0")]
    [DebuggerStepThrough]
    public class Timbrado : SoapHttpClientProtocol
    {
        private SendOrPostCallback cancelarOperationCompleted;

        private SendOrPostCallback enviarSolicitudCancelacionOperationCompleted;

        private SendOrPostCallback timbrarBase64OperationCompleted;

        private SendOrPostCallback timbrarOperationCompleted;

        private SendOrPostCallback cancelarBase64OperationCompleted;

        private bool useDefaultCredentialsSetExplicitly;

        public new string Url
        {
            get
            {
                return base.Url;
            }
            set
            {
                if (this.IsLocalFileSystemWebService(base.Url) && !this.useDefaultCredentialsSetExplicitly && !this.IsLocalFileSystemWebService(value))
                {
                    base.UseDefaultCredentials = false;
                }
                base.Url = value;
            }
        }

        public new bool UseDefaultCredentials
        {
            get
            {
                return base.UseDefaultCredentials;
            }
            set
            {
                base.UseDefaultCredentials = value;
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }

        public event cancelarCompletedEventHandler cancelarCompleted;

        public event enviarSolicitudCancelacionCompletedEventHandler enviarSolicitudCancelacionCompleted;

        public event timbrarBase64CompletedEventHandler timbrarBase64Completed;

        public event timbrarCompletedEventHandler timbrarCompleted;

        public event cancelarBase64CompletedEventHandler cancelarBase64Completed;

        public Timbrado()
        {
            this.Url = Settings.Default.CFDLib_CFDISolucionFactibleTest_Timbrado;
            if (this.IsLocalFileSystemWebService(this.Url))
            {
                this.UseDefaultCredentials = true;
                this.useDefaultCredentialsSetExplicitly = false;
                return;
            }
            this.useDefaultCredentialsSetExplicitly = true;
        }

        [return: XmlElement("return", IsNullable = true)]
        [SoapDocumentMethod("urn:cancelar", RequestNamespace = "http://timbrado.ws.cfdi.solucionfactible.com", ResponseNamespace = "http://timbrado.ws.cfdi.solucionfactible.com", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public CFDICancelacion cancelar([XmlElement(IsNullable = true)] string usuario, [XmlElement(IsNullable = true)] string password, [XmlElement("uuids", IsNullable = true)] string[] uuids, [XmlElement(DataType = "base64Binary", IsNullable = true)] byte[] derCertCSD, [XmlElement(DataType = "base64Binary", IsNullable = true)] byte[] derKeyCSD, [XmlElement(IsNullable = true)] string contrasenaCSD)
        {
            object[] array = new object[6];
            array[0] = usuario;
            array[1] = password;
            array[2] = uuids;
            array[3] = derCertCSD;
            array[4] = derKeyCSD;
            array[5] = contrasenaCSD;
            return (CFDICancelacion)base.Invoke("cancelar", array)[0];
        }

        public void cancelarAsync(string usuario, string password, string[] uuids, byte[] derCertCSD, byte[] derKeyCSD, string contrasenaCSD)
        {
            this.cancelarAsync(usuario, password, uuids, derCertCSD, derKeyCSD, contrasenaCSD, null);
        }

        public void cancelarAsync(string usuario, string password, string[] uuids, byte[] derCertCSD, byte[] derKeyCSD, string contrasenaCSD, object userState)
        {
            if (this.cancelarOperationCompleted == null)
            {
                this.cancelarOperationCompleted = new SendOrPostCallback(this.OncancelarOperationCompleted);
            }
            base.InvokeAsync("cancelar", new object[]
            {
                usuario,
                password,
                uuids,
                derCertCSD,
                derKeyCSD,
                contrasenaCSD
            }, this.cancelarOperationCompleted, userState);
        }

        private void OncancelarOperationCompleted(object arg)
        {
            if (this.cancelarCompleted != null)
            {
                InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
                this.cancelarCompleted(this, new cancelarCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
            }
        }

        [return: XmlElement("return", IsNullable = true)]
        [SoapDocumentMethod("urn:enviarSolicitudCancelacion", RequestNamespace = "http://timbrado.ws.cfdi.solucionfactible.com", ResponseNamespace = "http://timbrado.ws.cfdi.solucionfactible.com", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public CFDICancelacion enviarSolicitudCancelacion([XmlElement(IsNullable = true)] string usuario, [XmlElement(IsNullable = true)] string password, [XmlElement(DataType = "base64Binary", IsNullable = true)] byte[] solicitudCancelacion)
        {
            object[] array = new object[3];
            array[0] = usuario;
            array[1] = password;
            array[2] = solicitudCancelacion;
            return (CFDICancelacion)base.Invoke("enviarSolicitudCancelacion", array)[0];
        }

        public void enviarSolicitudCancelacionAsync(string usuario, string password, byte[] solicitudCancelacion)
        {
            this.enviarSolicitudCancelacionAsync(usuario, password, solicitudCancelacion, null);
        }

        public void enviarSolicitudCancelacionAsync(string usuario, string password, byte[] solicitudCancelacion, object userState)
        {
            if (this.enviarSolicitudCancelacionOperationCompleted == null)
            {
                this.enviarSolicitudCancelacionOperationCompleted = new SendOrPostCallback(this.OnenviarSolicitudCancelacionOperationCompleted);
            }
            base.InvokeAsync("enviarSolicitudCancelacion", new object[]
            {
                usuario,
                password,
                solicitudCancelacion
            }, this.enviarSolicitudCancelacionOperationCompleted, userState);
        }

        private void OnenviarSolicitudCancelacionOperationCompleted(object arg)
        {
            if (this.enviarSolicitudCancelacionCompleted != null)
            {
                InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
                this.enviarSolicitudCancelacionCompleted(this, new enviarSolicitudCancelacionCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
            }
        }

        [return: XmlElement("return", IsNullable = true)]
        [SoapDocumentMethod("urn:timbrarBase64", RequestNamespace = "http://timbrado.ws.cfdi.solucionfactible.com", ResponseNamespace = "http://timbrado.ws.cfdi.solucionfactible.com", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public CFDICertificacion timbrarBase64([XmlElement(IsNullable = true)] string usuario, [XmlElement(IsNullable = true)] string password, [XmlElement(IsNullable = true)] string cfdiBase64, bool zip, [XmlIgnore] bool zipSpecified)
        {
            object[] array = new object[5];
            array[0] = usuario;
            array[1] = password;
            array[2] = cfdiBase64;
            array[3] = zip;
            array[4] = zipSpecified;
            return (CFDICertificacion)base.Invoke("timbrarBase64", array)[0];
        }

        public void timbrarBase64Async(string usuario, string password, string cfdiBase64, bool zip, bool zipSpecified)
        {
            this.timbrarBase64Async(usuario, password, cfdiBase64, zip, zipSpecified, null);
        }

        public void timbrarBase64Async(string usuario, string password, string cfdiBase64, bool zip, bool zipSpecified, object userState)
        {
            if (this.timbrarBase64OperationCompleted == null)
            {
                this.timbrarBase64OperationCompleted = new SendOrPostCallback(this.OntimbrarBase64OperationCompleted);
            }
            base.InvokeAsync("timbrarBase64", new object[]
            {
                usuario,
                password,
                cfdiBase64,
                zip,
                zipSpecified
            }, this.timbrarBase64OperationCompleted, userState);
        }

        private void OntimbrarBase64OperationCompleted(object arg)
        {
            if (this.timbrarBase64Completed != null)
            {
                InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
                this.timbrarBase64Completed(this, new timbrarBase64CompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
            }
        }

        [return: XmlElement("return", IsNullable = true)]
        [SoapDocumentMethod("urn:timbrar", RequestNamespace = "http://timbrado.ws.cfdi.solucionfactible.com", ResponseNamespace = "http://timbrado.ws.cfdi.solucionfactible.com", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public CFDICertificacion timbrar([XmlElement(IsNullable = true)] string usuario, [XmlElement(IsNullable = true)] string password, [XmlElement(DataType = "base64Binary", IsNullable = true)] byte[] cfdi, bool zip, [XmlIgnore] bool zipSpecified)
        {
            object[] array = new object[5];
            array[0] = usuario;
            array[1] = password;
            array[2] = cfdi;
            array[3] = zip;
            array[4] = zipSpecified;
            return (CFDICertificacion)base.Invoke("timbrar", array)[0];
        }

        public void timbrarAsync(string usuario, string password, byte[] cfdi, bool zip, bool zipSpecified)
        {
            this.timbrarAsync(usuario, password, cfdi, zip, zipSpecified, null);
        }

        public void timbrarAsync(string usuario, string password, byte[] cfdi, bool zip, bool zipSpecified, object userState)
        {
            if (this.timbrarOperationCompleted == null)
            {
                this.timbrarOperationCompleted = new SendOrPostCallback(this.OntimbrarOperationCompleted);
            }
            base.InvokeAsync("timbrar", new object[]
            {
                usuario,
                password,
                cfdi,
                zip,
                zipSpecified
            }, this.timbrarOperationCompleted, userState);
        }

        private void OntimbrarOperationCompleted(object arg)
        {
            if (this.timbrarCompleted != null)
            {
                InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
                this.timbrarCompleted(this, new timbrarCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
            }
        }

        [return: XmlElement("return", IsNullable = true)]
        [SoapDocumentMethod("urn:cancelarBase64", RequestNamespace = "http://timbrado.ws.cfdi.solucionfactible.com", ResponseNamespace = "http://timbrado.ws.cfdi.solucionfactible.com", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public CFDICancelacion cancelarBase64([XmlElement(IsNullable = true)] string usuario, [XmlElement(IsNullable = true)] string password, [XmlElement("uuids", IsNullable = true)] string[] uuids, [XmlElement(IsNullable = true)] string derCertCSDBase64, [XmlElement(IsNullable = true)] string derKeyCSDBase64, [XmlElement(IsNullable = true)] string contrasenaCSD)
        {
            object[] array = new object[6];
            array[0] = usuario;
            array[1] = password;
            array[2] = uuids;
            array[3] = derCertCSDBase64;
            array[4] = derKeyCSDBase64;
            array[5] = contrasenaCSD;
            return (CFDICancelacion)base.Invoke("cancelarBase64", array)[0];
        }

        public void cancelarBase64Async(string usuario, string password, string[] uuids, string derCertCSDBase64, string derKeyCSDBase64, string contrasenaCSD)
        {
            this.cancelarBase64Async(usuario, password, uuids, derCertCSDBase64, derKeyCSDBase64, contrasenaCSD, null);
        }

        public void cancelarBase64Async(string usuario, string password, string[] uuids, string derCertCSDBase64, string derKeyCSDBase64, string contrasenaCSD, object userState)
        {
            if (this.cancelarBase64OperationCompleted == null)
            {
                this.cancelarBase64OperationCompleted = new SendOrPostCallback(this.OncancelarBase64OperationCompleted);
            }
            base.InvokeAsync("cancelarBase64", new object[]
            {
                usuario,
                password,
                uuids,
                derCertCSDBase64,
                derKeyCSDBase64,
                contrasenaCSD
            }, this.cancelarBase64OperationCompleted, userState);
        }

        private void OncancelarBase64OperationCompleted(object arg)
        {
            if (this.cancelarBase64Completed != null)
            {
                InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
                this.cancelarBase64Completed(this, new cancelarBase64CompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
            }
        }

        public new void CancelAsync(object userState)
        {
            base.CancelAsync(userState);
        }

        private bool IsLocalFileSystemWebService(string url)
        {
            if (url == null || url == string.Empty)
            {
                return false;
            }
            Uri uri = new Uri(url);
            return uri.Port >= 1024 && string.Compare(uri.Host, "localHost", StringComparison.OrdinalIgnoreCase) == 0;
        }
    }

    [GeneratedCode("System.Web.Services", "4.8.3761.0")]
    [DebuggerStepThrough]
    public class cancelarBase64CompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        public CFDICancelacion Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (CFDICancelacion)this.results[0];
            }
        }

        internal cancelarBase64CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }
    }

    [GeneratedCode("System.Web.Services", "4.8.3761.0")]
    [DebuggerStepThrough]
    public class cancelarCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        public CFDICancelacion Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (CFDICancelacion)this.results[0];
            }
        }

        internal cancelarCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }
    }

    [GeneratedCode("System.Web.Services", "4.8.3761.0")]
    [DebuggerStepThrough]
    public class enviarSolicitudCancelacionCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        public CFDICancelacion Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (CFDICancelacion)this.results[0];
            }
        }

        internal enviarSolicitudCancelacionCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }
    }

    [GeneratedCode("System.Web.Services", "4.8.3761.0")]
    [DebuggerStepThrough]
    public class timbrarBase64CompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        public CFDICertificacion Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (CFDICertificacion)this.results[0];
            }
        }

        internal timbrarBase64CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }
    }

    [GeneratedCode("System.Web.Services", "4.8.3761.0")]
    [DebuggerStepThrough]
    public class timbrarCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        public CFDICertificacion Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (CFDICertificacion)this.results[0];
            }
        }

        internal timbrarCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }
    }
}
