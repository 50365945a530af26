using System;
using System.CodeDom.Compiler;
using System.Diagnostics;
using System.Xml.Serialization;

namespace CFDLib.CFDISolucionFactible
{
    /// <remarks/>
    [GeneratedCode("System.Xml", "4.8.3761.0")]
    [Serializable]
    [DebuggerStepThrough]
    [XmlType(Namespace = "http://timbrado.ws.cfdi.solucionfactible.com/xsd")]
    public class CFDICancelacion
    {

        private string mensajeField;

        private CFDIResultadoCancelacion[] resultadosField;

        private int statusField;

        private bool statusFieldSpecified;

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
        [XmlElement("resultados", IsNullable = true)]
        public CFDIResultadoCancelacion[] resultados
        {
            get
            {
                return this.resultadosField;
            }
            set
            {
                this.resultadosField = value;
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
}
