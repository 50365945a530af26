Namespace Ecodex.Test.Clientes

    ''' <summary>
    ''' ConfigurationName differs from the Real contract's. Configuration must hold a separate
    ''' endpoint entry keyed by this exact string.
    ''' </summary>
    <System.ServiceModel.ServiceContractAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", ConfigurationName:="Ecodex.Test.Clientes.Clientes"),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>
    Public Interface Clientes

        ''' <summary>
        ''' The request Action path segment is ServicioClientes, while the reply and fault actions
        ''' use Clientes. WCF matches each string literally.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/EstatusCuenta", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/EstatusCuentaResponse"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/EstatusCuentaFallaSesionFault", Name:="FallaSesion"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/EstatusCuentaFallaServicioFault", Name:="FallaServicio")>
        Function EstatusCuenta(ByVal request As SolicitudEstatusCuenta) As RespuestaEstatusCuenta

        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/Registrar", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarResponse"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaValidacion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarFallaValidacionFault", Name:="FallaValidacion"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarFallaSesionFault", Name:="FallaSesion"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarFallaServicioFault", Name:="FallaServicio")>
        Function Registrar(ByVal request As SolicitudRegistroCliente1) As RespuestaRegistroCliente

        ''' <summary>
        ''' Only FallaServicio and FallaSesion are typed here. A validation fault for this call
        ''' would surface as an untyped FaultException.
        ''' </summary>
        <System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/TokenCertificadoFallaServicioFault", Name:="FallaServicio"),
         System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/TokenCertificado", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/TokenCertificadoResponse"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/TokenCertificadoFallaSesionFault", Name:="FallaSesion")>
        Function TokenCertificado(ByVal request As SolicitudTokenCertificado1) As RespuestaSolicitudTokenCertificado
    End Interface
End Namespace
