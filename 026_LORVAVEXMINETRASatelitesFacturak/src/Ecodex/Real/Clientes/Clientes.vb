' Declares the WCF service contract a client uses to make synchronous request-reply account calls
' to the Ecodex CFDI service, each sending one request message and returning one response. A proxy
' built from the interface, for example through ChannelFactory, finds its endpoint in
' configuration by the ConfigurationName. Declared faults reach the caller as FaultException(Of
' FallaSesion), FaultException(Of FallaServicio) or FaultException(Of FallaValidacion).
Namespace Ecodex.Real.Clientes

    ''' <summary>
    ''' A client endpoint's contract setting must equal this ConfigurationName exactly, or WCF
    ''' cannot find an endpoint for the proxy.
    ''' </summary>
    <System.ServiceModel.ServiceContractAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", ConfigurationName:="Ecodex.Real.Clientes.Clientes"),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>
    Public Interface Clientes

        ''' <summary>
        ''' The Action path uses ServicioClientes, while ReplyAction and the fault actions use
        ''' Clientes. WCF compares these strings exactly, so each must stay as the service expects.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/EstatusCuenta", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/EstatusCuentaResponse"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/EstatusCuentaFallaSesionFault", Name:="FallaSesion"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/EstatusCuentaFallaServicioFault", Name:="FallaServicio")>
        Function EstatusCuenta(ByVal request As SolicitudEstatusCuenta) As RespuestaEstatusCuenta

        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/Registrar", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarResponse"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaValidacion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarFallaValidacionFault", Name:="FallaValidacion"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarFallaServicioFault", Name:="FallaServicio"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarFallaSesionFault", Name:="FallaSesion")>
        Function Registrar(ByVal request As SolicitudRegistroCliente1) As RespuestaRegistroCliente

        ''' <summary>
        ''' Only session and service faults are typed for this call. Any other fault arrives as a
        ''' plain FaultException.
        ''' </summary>
        <System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/TokenCertificadoFallaSesionFault", Name:="FallaSesion"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/TokenCertificadoFallaServicioFault", Name:="FallaServicio"),
         System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/TokenCertificado", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/TokenCertificadoResponse")>
        Function TokenCertificado(ByVal request As SolicitudTokenCertificado1) As RespuestaSolicitudTokenCertificado
    End Interface
End Namespace
