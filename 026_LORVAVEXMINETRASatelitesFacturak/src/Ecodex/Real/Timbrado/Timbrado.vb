' Declares the WCF service contract for the Ecodex CFDI Timbrado service: synchronous
' request-reply operations to submit XML, cancel, retrieve a prior result and read the server's
' time. Each operation takes one request message and returns one response. A proxy built from this
' interface reads its address and binding from the client endpoint whose contract matches the
' ConfigurationName. A fault the service raises comes back as FaultException(Of T) when T is
' declared on that operation.
Namespace Ecodex.Real.Timbrado

    ''' <summary>
    ''' This ConfigurationName is what the client endpoint's contract setting must equal. Changing
    ''' it here without changing configuration leaves the proxy without an endpoint.
    ''' </summary>
    <System.ServiceModel.ServiceContractAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", ConfigurationName:="Ecodex.Real.Timbrado.Timbrado"),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>
    Public Interface Timbrado

        ''' <summary>
        ''' FallaValidacion, FallaSesion and FallaServicio are all typed here. FaultException(Of T)
        ''' derives from FaultException, so catch the typed faults before the untyped one or they
        ''' are never reached.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXML", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXMLResponse"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaValidacion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXMLFallaValidacionFault", Name:="FallaValidacion"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXMLFallaSesionFault", Name:="FallaSesion"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXMLFallaServicioFault", Name:="FallaServicio")>
        Function TimbraXML(ByVal request As SolicitudTimbraXML) As RespuestaTimbraXML

        ''' <summary>
        ''' Attribute order in this list has no effect. The call declares the same three typed
        ''' faults as TimbraXML, each with its own CancelaTimbrado fault action.
        ''' </summary>
        <System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbradoFallaServicioFault", Name:="FallaServicio"),
         System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbrado", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbradoResponse"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaValidacion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbradoFallaValidacionFault", Name:="FallaValidacion"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbradoFallaSesionFault", Name:="FallaSesion")>
        Function CancelaTimbrado(ByVal request As SolicitudCancelaTimbrado) As RespuestaCancelaTimbrado

        ''' <summary>
        ''' Declares the same three typed faults. Each fault's Action string must match what the
        ''' service sends so that WCF can map it to the right FaultException(Of T).
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbrado", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbradoResponse"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbradoFallaServicioFault", Name:="FallaServicio"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbradoFallaSesionFault", Name:="FallaSesion"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaValidacion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbradoFallaValidacionFault", Name:="FallaValidacion")>
        Function ObtenerTimbrado(ByVal request As SolicitudObtenerTimbrado) As RespuestaObtenerTimbrado

        ''' <summary>
        ''' The request Action is the bare string ObtenerHoraServidor, not a full URI like the
        ''' others, while the reply keeps the full URI. Both are matched literally. Only
        ''' FallaServicio is typed for this call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="ObtenerHoraServidor", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerHoraServidorResponse"),
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerHoraServidorFallaServicioFault", Name:="FallaServicio")>
        Function ObtenerHoraServidor(ByVal request As SolicitudHora) As RespuestaHoraSistema
    End Interface
End Namespace
