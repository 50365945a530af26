Namespace Ecodex.Test.Timbrado

    ''' <summary>
    ''' A proxy for this interface needs a client endpoint whose contract equals this
    ''' ConfigurationName. Without one, creating the proxy from configuration fails.
    ''' </summary>
    <System.ServiceModel.ServiceContractAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", ConfigurationName:="Ecodex.Test.Timbrado.Timbrado"),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>
    Public Interface Timbrado

        ''' <summary>
        ''' Three typed faults are declared. Catch FaultException(Of FallaValidacion),
        ''' FaultException(Of FallaSesion) and FaultException(Of FallaServicio) before the base
        ''' FaultException, since each derives from it.
        ''' </summary>
        <System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXMLFallaServicioFault", Name:="FallaServicio"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaValidacion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXMLFallaValidacionFault", Name:="FallaValidacion"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXMLFallaSesionFault", Name:="FallaSesion"),
         System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXML", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXMLResponse")>
        Function TimbraXML(ByVal request As SolicitudTimbraXML) As RespuestaTimbraXML

        ''' <summary>
        ''' Cancellation declares the same three typed faults as TimbraXML, each with its own
        ''' CancelaTimbrado fault action string.
        ''' </summary>
        <System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbradoFallaServicioFault", Name:="FallaServicio"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaValidacion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbradoFallaValidacionFault", Name:="FallaValidacion"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbradoFallaSesionFault", Name:="FallaSesion"),
         System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbrado", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbradoResponse")>
        Function CancelaTimbrado(ByVal request As SolicitudCancelaTimbrado) As RespuestaCancelaTimbrado

        ''' <summary>
        ''' Retrieving a prior result can raise any of the three typed faults. Their Action strings
        ''' must equal what the service sends for WCF to pick the right type.
        ''' </summary>
        <System.ServiceModel.FaultContractAttribute(GetType(FallaValidacion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbradoFallaValidacionFault", Name:="FallaValidacion"),
         System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbrado", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbradoResponse"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbradoFallaSesionFault", Name:="FallaSesion"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbradoFallaServicioFault", Name:="FallaServicio")>
        Function ObtenerTimbrado(ByVal request As SolicitudObtenerTimbrado) As RespuestaObtenerTimbrado

        ''' <summary>
        ''' The request Action is the bare ObtenerHoraServidor rather than a full URI, and only
        ''' FallaServicio is typed. Both strings are compared exactly.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="ObtenerHoraServidor", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerHoraServidorResponse"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerHoraServidorFallaServicioFault", Name:="FallaServicio")>
        Function ObtenerHoraServidor(ByVal request As SolicitudHora) As RespuestaHoraSistema
    End Interface
End Namespace
