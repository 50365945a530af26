' Declares a WCF service contract with one Consulta operation, which sends a single string and
' returns an Acuse reply.
Namespace ConsultaCFDI

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="ConsultaCFDI.IConsultaCFDIService")> _
    Public Interface IConsultaCFDIService

        ''' <summary>
        ''' Action and ReplyAction must match the remote service's SOAP values exactly, or the call
        ''' is not dispatched.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IConsultaCFDIService/Consulta", ReplyAction:="http://tempuri.org/IConsultaCFDIService/ConsultaResponse")> _
        Function Consulta(ByVal expresionImpresa As String) As Acuse

    End Interface

End Namespace
