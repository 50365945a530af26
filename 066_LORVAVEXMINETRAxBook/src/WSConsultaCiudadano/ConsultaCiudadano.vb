' Declares the client-side WCF contract for a SOAP citizen lookup service with three
' request/response operations: by individual identifier, by identifier and by name. Each operation
' sends its typed request message and gets back a matching response message, serialized with
' XmlSerializer and able to carry faults.
Namespace WSConsultaCiudadano
''' <summary>
''' ConfigurationName is the contract name that endpoint configuration must use to bind to this
''' interface.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ServiceModel.ServiceContractAttribute(Namespace:="http://www.registrocivil.gob.ec", ConfigurationName:="WSConsultaCiudadano.ConsultaCiudadano")>  _
Public Interface ConsultaCiudadano
    
    ''' <summary>
    ''' ReplyAction "*" lets a reply carrying any action header be accepted.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://www.registrocivil.gob.ec/BusquedaPorNuiIndividual", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function BusquedaPorNuiIndividual(ByVal request As BusquedaPorNuiIndividual) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> BusquedaPorNuiIndividualResponse
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://www.registrocivil.gob.ec/BusquedaPorNui", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function BusquedaPorNui(ByVal request As BusquedaPorNui) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> BusquedaPorNuiResponse
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://www.registrocivil.gob.ec/BusquedaPorNombre", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function BusquedaPorNombre(ByVal request As BusquedaPorNombre) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> BusquedaPorNombreResponse
    
End Interface
End Namespace
