Namespace ConsultaCFDI

    ''' <summary>
    ''' Client of the SAT's CFDI status service over the contract IConsultaCFDIService; its endpoint
    ''' (address and binding) comes from the program's .config under the contract's configuration name.
    ''' </summary>
    Partial Public Class ConsultaCFDIServiceClient
        Inherits System.ServiceModel.ClientBase(Of IConsultaCFDIService)
        Implements IConsultaCFDIService

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        Public Function Consulta(ByVal expresionImpresa As String) As Acuse Implements IConsultaCFDIService.Consulta
            Return MyBase.Channel.Consulta(expresionImpresa)
        End Function

    End Class

End Namespace
