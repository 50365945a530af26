using System;
using System.Web.Services;
using System.Xml.Serialization;
using System.ComponentModel;
using System.Diagnostics;
using System.Xml;
using System.Web.Services.Protocols;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.VerificaSolicitudDescargaService
{
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://DescargaMasivaTerceros.sat.gob.mx")]
    public class VerificaSolicitudDescargaMasivaTercero : object, System.ComponentModel.INotifyPropertyChanged
    {
        private SignatureType signatureField;
        private string idSolicitudField;
        private string rfcSolicitanteField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Namespace = "http://www.w3.org/2000/09/xmldsig#", Order = 0)]
        public SignatureType Signature
        {
            get
            {
                return this.signatureField;
            }
            set
            {
                this.signatureField = value;
                this.RaisePropertyChanged("Signature");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string IdSolicitud
        {
            get
            {
                return this.idSolicitudField;
            }
            set
            {
                this.idSolicitudField = value;
                this.RaisePropertyChanged("IdSolicitud");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string RfcSolicitante
        {
            get
            {
                return this.rfcSolicitanteField;
            }
            set
            {
                this.rfcSolicitanteField = value;
                this.RaisePropertyChanged("RfcSolicitante");
            }
        }

        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        protected void RaisePropertyChanged(string propertyName)
        {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null))
            {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://DescargaMasivaTerceros.sat.gob.mx")]
    public class RespuestaVerificaSolicitudDescMasTercero : object, System.ComponentModel.INotifyPropertyChanged
    {
        private string[] idsPaquetesField;
        private string codEstatusField;
        private int estadoSolicitudField;
        private string codigoEstadoSolicitudField;
        private int numeroCFDIsField;
        private string mensajeField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("IdsPaquetes", Order = 0)]
        public string[] IdsPaquetes
        {
            get
            {
                return this.idsPaquetesField;
            }
            set
            {
                this.idsPaquetesField = value;
                this.RaisePropertyChanged("IdsPaquetes");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string CodEstatus
        {
            get
            {
                return this.codEstatusField;
            }
            set
            {
                this.codEstatusField = value;
                this.RaisePropertyChanged("CodEstatus");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int EstadoSolicitud
        {
            get
            {
                return this.estadoSolicitudField;
            }
            set
            {
                this.estadoSolicitudField = value;
                this.RaisePropertyChanged("EstadoSolicitud");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string CodigoEstadoSolicitud
        {
            get
            {
                return this.codigoEstadoSolicitudField;
            }
            set
            {
                this.codigoEstadoSolicitudField = value;
                this.RaisePropertyChanged("CodigoEstadoSolicitud");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int NumeroCFDIs
        {
            get
            {
                return this.numeroCFDIsField;
            }
            set
            {
                this.numeroCFDIsField = value;
                this.RaisePropertyChanged("NumeroCFDIs");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Mensaje
        {
            get
            {
                return this.mensajeField;
            }
            set
            {
                this.mensajeField = value;
                this.RaisePropertyChanged("Mensaje");
            }
        }

        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        protected void RaisePropertyChanged(string propertyName)
        {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null))
            {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
}
