' Declares a WCF service contract with one remote operation, GetEmail, which sends a code and a
' license and returns a CLS_Email_Info.
Option Strict Off
Option Explicit On

Namespace MinetraConfig

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="MinetraConfig.IService")>
    Public Interface IService

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetEmail", ReplyAction:="http://tempuri.org/IService/GetEmailResponse")>
        Function GetEmail(ByVal code As String, ByVal license As String) As CLS_Email_Info

        ''' <summary>
        ''' Shares its Action and ReplyAction with GetEmail, so WCF treats both as one operation;
        ''' this form returns a Task instead of blocking.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetEmail", ReplyAction:="http://tempuri.org/IService/GetEmailResponse")>
        Function GetEmailAsync(ByVal code As String, ByVal license As String) As System.Threading.Tasks.Task(Of CLS_Email_Info)
    End Interface

End Namespace
