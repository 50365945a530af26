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
    public class CFDIResultadoCancelacion
    {

        private string mensajeField;

        private int statusField;

        private bool statusFieldSpecified;

        private string statusUUIDField;

        private string uuidField;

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

        /// <remarks/>
        [XmlElement(IsNullable = true)]
        public string statusUUID
        {
            get
            {
                return this.statusUUIDField;
            }
            set
            {
                this.statusUUIDField = value;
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
    }
}
