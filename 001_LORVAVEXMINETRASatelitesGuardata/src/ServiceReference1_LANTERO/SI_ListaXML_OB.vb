Option Strict On
Option Explicit On

Namespace ServiceReference1_LANTERO

    ''' <summary>
    ''' The contract of the SAP list service (RFC ZW08_FM_LIST_XML) that SI_ListaXML_OBClient and the
    ''' channels of MonitorConfigForm call; request and response are the message contracts beside it.
    ''' </summary>
    <Global.System.ServiceModel.ServiceContractAttribute([Namespace]:="urn:sap-com:document:sap:rfc:functions", ConfigurationName:="ServiceReference1_LANTERO.SI_ListaXML_OB")>
    Public Interface SI_ListaXML_OB

        <Global.System.ServiceModel.OperationContractAttribute(Action:="http://sap.com/xi/WebService/soap1.1", ReplyAction:="*"),
         Global.System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function SI_ListaXML_OB(ByVal request As SI_ListaXML_OBRequest) As SI_ListaXML_OBResponse

        <Global.System.ServiceModel.OperationContractAttribute(Action:="http://sap.com/xi/WebService/soap1.1", ReplyAction:="*")>
        Function SI_ListaXML_OBAsync(ByVal request As SI_ListaXML_OBRequest) As Global.System.Threading.Tasks.Task(Of SI_ListaXML_OBResponse)
    End Interface

    Public Interface SI_ListaXML_OBChannel
        Inherits SI_ListaXML_OB, Global.System.ServiceModel.IClientChannel
    End Interface

End Namespace
