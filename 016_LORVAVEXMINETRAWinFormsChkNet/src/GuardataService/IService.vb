Namespace GuardataService

    ''' <summary>
    ''' Contract of the Guardata WCF service, as the generated ServiceClient calls it.
    ''' </summary>
    <System.ServiceModel.ServiceContractAttribute(ConfigurationName:="GuardataService.IService")>
    Public Interface IService

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/DoWork", ReplyAction:="http://tempuri.org/IService/DoWorkResponse")>
        Sub DoWork()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/HelloWorld", ReplyAction:="http://tempuri.org/IService/HelloWorldResponse")>
        Function HelloWorld() As String

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetUser", ReplyAction:="http://tempuri.org/IService/GetUserResponse")>
        Function GetUser(ByVal User As String) As ContactInfo

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetUserById", ReplyAction:="http://tempuri.org/IService/GetUserByIdResponse")>
        Function GetUserById(ByVal UserId As Integer) As ContactInfo

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/ActivateUser", ReplyAction:="http://tempuri.org/IService/ActivateUserResponse")>
        Function ActivateUser(ByVal UserId As Integer) As ContactInfo

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/ContactConfigurationIsValid", ReplyAction:="http://tempuri.org/IService/ContactConfigurationIsValidResponse")>
        Function ContactConfigurationIsValid(ByVal ContactInfo As ContactInfo) As Boolean

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/ContactEmailExists", ReplyAction:="http://tempuri.org/IService/ContactEmailExistsResponse")>
        Function ContactEmailExists(ByVal Email As String) As Boolean

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/ContactUserNameExists", ReplyAction:="http://tempuri.org/IService/ContactUserNameExistsResponse")>
        Function ContactUserNameExists(ByVal UserName As String) As Boolean

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/SaveContact", ReplyAction:="http://tempuri.org/IService/SaveContactResponse")>
        Function SaveContact(ByVal ContactInfo As ContactInfo) As Integer

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/RegisterGuardataPurchase", ReplyAction:="http://tempuri.org/IService/RegisterGuardataPurchaseResponse")>
        Function RegisterGuardataPurchase(ByVal GuardataUserId As Integer, ByVal LicenseOrderId As Integer) As Boolean

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService/GetGuardataConnectionInfo", ReplyAction:="http://tempuri.org/IService/GetGuardataConnectionInfoResponse")>
        Function GetGuardataConnectionInfo() As ConnectionInfo

    End Interface

End Namespace
