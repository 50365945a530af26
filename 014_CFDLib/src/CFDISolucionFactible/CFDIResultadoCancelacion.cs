using System;
using System.CodeDom.Compiler;
using System.Diagnostics;
using System.Xml.Serialization;

namespace CFDLib.CFDISolucionFactible
{
    [GeneratedCode("System.Xml", "4.8.3761.0"), Serializable]
    [XmlType(Namespace = "http://timbrado.ws.cfdi.solucionfactible.com/xsd"), DebuggerStepThrough]
    public class CFDIResultadoCancelacion
    {
        private string mensajeField;
        private int statusField;
        private bool statusFieldSpecified;
        private string statusUUIDField;
        private string uuidField;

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
        public string statusUUID
        {
            get
            {
                return statusUUIDField;
            }
            set
            {
                statusUUIDField = value;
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
    }
}
