Imports System.Runtime.Serialization
Imports System.ServiceModel

' The messages and data contracts of the live Clientes service that its contract and client use
' and that were missing; the test service's reference holds the same contract.
Namespace Ecodex.Real.Clientes

    <DataContract(Name:="FallaSesion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>
    Public NotInheritable Class FallaSesion
        <DataMember(IsRequired:=True)> Public Property RFC As String
        <DataMember(Order:=1)> Public Property Estatus As Integer
        <DataMember(Order:=2)> Public Property Descripcion As String
    End Class

    <DataContract(Name:="FallaValidacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>
    Public NotInheritable Class FallaValidacion
        <DataMember(IsRequired:=True)> Public Property RFC As String
        <DataMember(IsRequired:=True, Order:=1)> Public Property Numero As Integer
        <DataMember(Order:=2)> Public Property Descripcion As String
        <DataMember(Order:=3)> Public Property Nodo As String
        <DataMember(Order:=4)> Public Property Antecedente As String
        <DataMember(Order:=5)> Public Property Sugerencia As String
        <DataMember(Order:=6)> Public Property Evento As String
    End Class

    <DataContract(Name:="ResultadoRegistroEmisor", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>
    Public NotInheritable Class ResultadoRegistroEmisor
        <DataMember()> Public Property Emisor As Integer
        <DataMember()> Public Property Estatus As Short
        <DataMember(IsRequired:=True, Order:=2)> Public Property ClaveCertificado As ClaveCertificado
    End Class

    <DataContract(Name:="SolicitudRegistroCliente", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>
    Public NotInheritable Class SolicitudRegistroCliente
        <DataMember()> Public Property Emisor As Emisor
        <DataMember()> Public Property Integrador As Long
        <DataMember()> Public Property TransaccionId As Long
    End Class

    <DataContract(Name:="SolicitudTokenCertificado", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>
    Public NotInheritable Class SolicitudTokenCertificado
        <DataMember()> Public Property ClaveEmisor As String
        <DataMember()> Public Property RFC As String
    End Class

    <MessageContract(WrapperName:="SolicitudEstatusCuenta", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class SolicitudEstatusCuenta
        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)> Public RFC As String
        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)> Public TransaccionID As Long
    End Class

    <MessageContract(WrapperName:="RespuestaEstatusCuenta", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class RespuestaEstatusCuenta
        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)> Public Estatus As CuentaEstatus
        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)> Public ListaCertificados As ListaCertificados
        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=2)> Public TransaccionID As Long
    End Class

    <MessageContract(IsWrapped:=False)>
    Public Class SolicitudRegistroCliente1
        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)> Public SolicitudRegistroCliente As SolicitudRegistroCliente
    End Class

    <MessageContract(IsWrapped:=False)>
    Public Class RespuestaRegistroCliente
        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)> Public Respuesta As ResultadoRegistroEmisor
    End Class

    <MessageContract(IsWrapped:=False)>
    Public Class RespuestaSolicitudTokenCertificado
        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)> Public ClaveCertificado As ClaveCertificado
    End Class

End Namespace
