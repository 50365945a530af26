using System;
using System.CodeDom.Compiler;
using System.Diagnostics;
using System.Xml.Serialization;

namespace CFDLib.CFDISolucionFactible
{
    [GeneratedCode("System.Xml", "4.8.3761.0"), Serializable]
    [XmlType(Namespace = "http://timbrado.ws.cfdi.solucionfactible.com/xsd"), DebuggerStepThrough]
    public class CFDIResultadoCertificacion
    {
        private string cadenaOriginalField;
        private string certificadoSATField;
        private byte[] cfdiTimbradoField;
        private DateTime? fechaTimbradoField;
        private bool fechaTimbradoFieldSpecified;
        private string mensajeField;
        private byte[] qrCodeField;
        private string selloSATField;
        private int statusField;
        private bool statusFieldSpecified;
        private string uuidField;
        private string versionTFDField;

        [XmlElement(IsNullable = true)]
        public string cadenaOriginal
        {
            get
            {
                return cadenaOriginalField;
            }
            set
            {
                cadenaOriginalField = value;
            }
        }

        [XmlElement(IsNullable = true)]
        public string certificadoSAT
        {
            get
            {
                return certificadoSATField;
            }
            set
            {
                certificadoSATField = value;
            }
        }

        [XmlElement(DataType = "base64Binary", IsNullable = true)]
        public byte[] cfdiTimbrado
        {
            get
            {
                return cfdiTimbradoField;
            }
            set
            {
                cfdiTimbradoField = value;
            }
        }

        [XmlElement(IsNullable = true)]
        public DateTime? fechaTimbrado
        {
            get
            {
                return fechaTimbradoField;
            }
            set
            {
                fechaTimbradoField = value;
            }
        }

        [XmlIgnore]
        public bool fechaTimbradoSpecified
        {
            get
            {
                return fechaTimbradoFieldSpecified;
            }
            set
            {
                fechaTimbradoFieldSpecified = value;
            }
        }

        [XmlElement(IsNullable = true)]
        public string mensaje
        {
            get
            {
                return mensajeField;
            }
            set
            {
                mensajeField = value;
            }
        }

        [XmlElement(DataType = "base64Binary", IsNullable = true)]
        public byte[] qrCode
        {
            get
            {
                return qrCodeField;
            }
            set
            {
                qrCodeField = value;
            }
        }

        [XmlElement(IsNullable = true)]
        public string selloSAT
        {
            get
            {
                return selloSATField;
            }
            set
            {
                selloSATField = value;
            }
        }

        public int status
        {
            get
            {
                return statusField;
            }
            set
            {
                statusField = value;
            }
        }

        [XmlIgnore]
        public bool statusSpecified
        {
            get
            {
                return statusFieldSpecified;
            }
            set
            {
                statusFieldSpecified = value;
            }
        }

        [XmlElement(IsNullable = true)]
        public string uuid
        {
            get
            {
                return uuidField;
            }
            set
            {
                uuidField = value;
            }
        }

        [XmlElement(IsNullable = true)]
        public string versionTFD
        {
            get
            {
                return versionTFDField;
            }
            set
            {
                versionTFDField = value;
            }
        }
    }
}
