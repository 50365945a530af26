using System;
using System.CodeDom.Compiler;
using System.Diagnostics;
using System.Xml.Serialization;

namespace CFDLib.CFDISolucionFactibleTest
{
    /// <remarks/>
    [GeneratedCode("System.Xml", "4.8.3761.0")]
    [Serializable]
    [DebuggerStepThrough]
    [XmlType(Namespace = "http://timbrado.ws.cfdi.solucionfactible.com/xsd")]
    public class CFDIResultadoCertificacion
    {

        private string cadenaOriginalField;

        private string certificadoSATField;

        private byte[] cfdiTimbradoField;

        private System.DateTime? fechaTimbradoField;

        private bool fechaTimbradoFieldSpecified;

        private string mensajeField;

        private byte[] qrCodeField;

        private string selloSATField;

        private int statusField;

        private bool statusFieldSpecified;

        private string uuidField;

        private string versionTFDField;

        /// <remarks/>
        [XmlElement(IsNullable = true)]
        public string cadenaOriginal
        {
            get
            {
                return this.cadenaOriginalField;
            }
            set
            {
                this.cadenaOriginalField = value;
            }
        }

        /// <remarks/>
        [XmlElement(IsNullable = true)]
        public string certificadoSAT
        {
            get
            {
                return this.certificadoSATField;
            }
            set
            {
                this.certificadoSATField = value;
            }
        }

        /// <remarks/>
        [XmlElement(DataType = "base64Binary", IsNullable = true)]
        public byte[] cfdiTimbrado
        {
            get
            {
                return this.cfdiTimbradoField;
            }
            set
            {
                this.cfdiTimbradoField = value;
            }
        }

        /// <remarks/>
        [XmlElement(IsNullable = true)]
        public System.DateTime? fechaTimbrado
        {
            get
            {
                return this.fechaTimbradoField;
            }
            set
            {
                this.fechaTimbradoField = value;
            }
        }

        /// <remarks/>
        [XmlIgnore]
        public bool fechaTimbradoSpecified
        {
            get
            {
                return this.fechaTimbradoFieldSpecified;
            }
            set
            {
                this.fechaTimbradoFieldSpecified = value;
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
        [XmlElement(DataType = "base64Binary", IsNullable = true)]
        public byte[] qrCode
        {
            get
            {
                return this.qrCodeField;
            }
            set
            {
                this.qrCodeField = value;
            }
        }

        /// <remarks/>
        [XmlElement(IsNullable = true)]
        public string selloSAT
        {
            get
            {
                return this.selloSATField;
            }
            set
            {
                this.selloSATField = value;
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

        /// <remarks/>
        [XmlElement(IsNullable = true)]
        public string uuid
        {
            get
            {
                return this.uuidField;
            }
            set
            {
                this.uuidField = value;
            }
        }

        /// <remarks/>
        [XmlElement(IsNullable = true)]
        public string versionTFD
        {
            get
            {
                return this.versionTFDField;
            }
            set
            {
                this.versionTFDField = value;
            }
        }
    }
}
