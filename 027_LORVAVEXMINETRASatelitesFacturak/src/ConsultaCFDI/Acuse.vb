Namespace ConsultaCFDI
    ''' <summary>
    ''' The SAT's answer about the status of a CFDI (ConsultaCFDIService.Consulta).
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="Acuse", [Namespace]:="http://schemas.datacontract.org/2004/07/Sat.Cfdi.Negocio.ConsultaCfdi.Servicio")>
    Public Class Acuse

        ''' <summary>The CFDI's status ("Vigente", "Cancelado", ...).</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Estado As String

    End Class
End Namespace
