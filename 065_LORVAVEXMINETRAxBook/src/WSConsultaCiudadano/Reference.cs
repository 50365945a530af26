namespace LORVAVEX.MINETRA.xBook.WSConsultaCiudadano {
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="BusquedaPorNombre", WrapperNamespace="http://www.registrocivil.gob.ec", IsWrapped=true)]
    public partial class BusquedaPorNombre {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CodigoInstitucion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CodigoAgencia;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=2)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Usuario;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=3)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Contrasenia;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=4)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Apellido1;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=5)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Apellido2;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=6)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Nombre1;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=7)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Nombre2;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=8)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string EdadInicio;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=9)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string EdadFinal;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=10)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Sexo;
        
        public BusquedaPorNombre(string CodigoInstitucion, string CodigoAgencia, string Usuario, string Contrasenia, string Apellido1, string Apellido2, string Nombre1, string Nombre2, string EdadInicio, string EdadFinal, string Sexo) {
            this.CodigoInstitucion = CodigoInstitucion;
            this.CodigoAgencia = CodigoAgencia;
            this.Usuario = Usuario;
            this.Contrasenia = Contrasenia;
            this.Apellido1 = Apellido1;
            this.Apellido2 = Apellido2;
            this.Nombre1 = Nombre1;
            this.Nombre2 = Nombre2;
            this.EdadInicio = EdadInicio;
            this.EdadFinal = EdadFinal;
            this.Sexo = Sexo;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="BusquedaPorNombreResponse", WrapperNamespace="http://www.registrocivil.gob.ec", IsWrapped=true)]
    public partial class BusquedaPorNombreResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public ciudadanos @return;
        
        public BusquedaPorNombreResponse(ciudadanos @return) {
            this.@return = @return;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="BusquedaPorNui", WrapperNamespace="http://www.registrocivil.gob.ec", IsWrapped=true)]
    public partial class BusquedaPorNui {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CodigoInstitucion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CodigoAgencia;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=2)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Usuario;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=3)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Contrasenia;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=4)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NUI;
        
        public BusquedaPorNui(string CodigoInstitucion, string CodigoAgencia, string Usuario, string Contrasenia, string NUI) {
            this.CodigoInstitucion = CodigoInstitucion;
            this.CodigoAgencia = CodigoAgencia;
            this.Usuario = Usuario;
            this.Contrasenia = Contrasenia;
            this.NUI = NUI;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="BusquedaPorNuiIndividual", WrapperNamespace="http://www.registrocivil.gob.ec", IsWrapped=true)]
    public partial class BusquedaPorNuiIndividual {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CodigoInstitucion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CodigoAgencia;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=2)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Usuario;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=3)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Contrasenia;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=4)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NUI;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=5)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string IndividualDactilar;
        
        public BusquedaPorNuiIndividual(string CodigoInstitucion, string CodigoAgencia, string Usuario, string Contrasenia, string NUI, string IndividualDactilar) {
            this.CodigoInstitucion = CodigoInstitucion;
            this.CodigoAgencia = CodigoAgencia;
            this.Usuario = Usuario;
            this.Contrasenia = Contrasenia;
            this.NUI = NUI;
            this.IndividualDactilar = IndividualDactilar;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="BusquedaPorNuiIndividualResponse", WrapperNamespace="http://www.registrocivil.gob.ec", IsWrapped=true)]
    public partial class BusquedaPorNuiIndividualResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public ciudadano @return;
        
        public BusquedaPorNuiIndividualResponse(ciudadano @return) {
            this.@return = @return;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="BusquedaPorNuiResponse", WrapperNamespace="http://www.registrocivil.gob.ec", IsWrapped=true)]
    public partial class BusquedaPorNuiResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.registrocivil.gob.ec", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public ciudadano @return;
        
        public BusquedaPorNuiResponse(ciudadano @return) {
            this.@return = @return;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    public partial class ConsultaCiudadanoClient : System.ServiceModel.ClientBase<ConsultaCiudadano>, ConsultaCiudadano {
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNuiIndividualResponse LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.ConsultaCiudadano.BusquedaPorNuiIndividual(global::LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNuiIndividual request) {
            return base.Channel.BusquedaPorNuiIndividual(request);
        }
        
        public ciudadano BusquedaPorNuiIndividual(string CodigoInstitucion, string CodigoAgencia, string Usuario, string Contrasenia, string NUI, string IndividualDactilar) {
            global::LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNuiIndividual inValue = new global::LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNuiIndividual();
            inValue.CodigoInstitucion = CodigoInstitucion;
            inValue.CodigoAgencia = CodigoAgencia;
            inValue.Usuario = Usuario;
            inValue.Contrasenia = Contrasenia;
            inValue.NUI = NUI;
            inValue.IndividualDactilar = IndividualDactilar;
            global::LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNuiIndividualResponse retVal = ((global::LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.ConsultaCiudadano)(this)).BusquedaPorNuiIndividual(inValue);
            return retVal.@return;
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNuiResponse LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.ConsultaCiudadano.BusquedaPorNui(global::LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNui request) {
            return base.Channel.BusquedaPorNui(request);
        }
        
        public ciudadano BusquedaPorNui(string CodigoInstitucion, string CodigoAgencia, string Usuario, string Contrasenia, string NUI) {
            global::LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNui inValue = new global::LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNui();
            inValue.CodigoInstitucion = CodigoInstitucion;
            inValue.CodigoAgencia = CodigoAgencia;
            inValue.Usuario = Usuario;
            inValue.Contrasenia = Contrasenia;
            inValue.NUI = NUI;
            global::LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNuiResponse retVal = ((global::LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.ConsultaCiudadano)(this)).BusquedaPorNui(inValue);
            return retVal.@return;
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        global::LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNombreResponse LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.ConsultaCiudadano.BusquedaPorNombre(global::LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNombre request) {
            return base.Channel.BusquedaPorNombre(request);
        }
        
        public ciudadanos BusquedaPorNombre(string CodigoInstitucion, string CodigoAgencia, string Usuario, string Contrasenia, string Apellido1, string Apellido2, string Nombre1, string Nombre2, string EdadInicio, string EdadFinal, string Sexo) {
            global::LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNombre inValue = new global::LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNombre();
            inValue.CodigoInstitucion = CodigoInstitucion;
            inValue.CodigoAgencia = CodigoAgencia;
            inValue.Usuario = Usuario;
            inValue.Contrasenia = Contrasenia;
            inValue.Apellido1 = Apellido1;
            inValue.Apellido2 = Apellido2;
            inValue.Nombre1 = Nombre1;
            inValue.Nombre2 = Nombre2;
            inValue.EdadInicio = EdadInicio;
            inValue.EdadFinal = EdadFinal;
            inValue.Sexo = Sexo;
            global::LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNombreResponse retVal = ((global::LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.ConsultaCiudadano)(this)).BusquedaPorNombre(inValue);
            return retVal.@return;
        }
    }
}
