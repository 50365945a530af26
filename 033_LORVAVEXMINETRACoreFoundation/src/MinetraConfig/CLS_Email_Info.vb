Namespace MinetraConfig

    ''' <summary>
    ''' Reply of the configuration service's GetEmail operation. Nothing in the code reads its
    ''' contents, so the contract carries no members.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="CLS_Email_Info", [Namespace]:="http://tempuri.org/")>
    Public Class CLS_Email_Info
    End Class

End Namespace
