namespace CFDLib.CFDIFatureHoyGetService {
    using System;
    using System.Diagnostics;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://cfdi.ws2.facturehoy.certus.com/")]
    public class wsServicioBO {
        
        private wsServicioBO[] arrayField;
        
        private int cantidadCFDIField;
        
        private int folioFinalField;
        
        private int folioInicialField;
        
        private int idProcessField;
        
        private string mensajeField;
        
        private string nombreServicioField;
        
        private string serieField;
        
        private int ultimoFolioUsadoField;
        
        [System.Xml.Serialization.XmlElementAttribute("array", Form=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable=true)]
        public wsServicioBO[] array {
            get {
                return this.arrayField;
            }
            set {
                this.arrayField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int cantidadCFDI {
            get {
                return this.cantidadCFDIField;
            }
            set {
                this.cantidadCFDIField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int folioFinal {
            get {
                return this.folioFinalField;
            }
            set {
                this.folioFinalField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int folioInicial {
            get {
                return this.folioInicialField;
            }
            set {
                this.folioInicialField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int idProcess {
            get {
                return this.idProcessField;
            }
            set {
                this.idProcessField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string mensaje {
            get {
                return this.mensajeField;
            }
            set {
                this.mensajeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string nombreServicio {
            get {
                return this.nombreServicioField;
            }
            set {
                this.nombreServicioField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string serie {
            get {
                return this.serieField;
            }
            set {
                this.serieField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int ultimoFolioUsado {
            get {
                return this.ultimoFolioUsadoField;
            }
            set {
                this.ultimoFolioUsadoField = value;
            }
        }
    }
}
