using System;
using System.Diagnostics;
using System.Xml.Serialization;

namespace CFDLib.CFDISolucionFactible
{
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://timbrado.ws.cfdi.solucionfactible.com/xsd")]
    public class CFDICertificacion
    {

        private string mensajeField;

        private CFDIResultadoCertificacion[] resultadosField;

        private int statusField;

        private bool statusFieldSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable = true)]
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
        [System.Xml.Serialization.XmlElementAttribute("resultados", IsNullable = true)]
        public CFDIResultadoCertificacion[] resultados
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
        [System.Xml.Serialization.XmlIgnoreAttribute()]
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
