Namespace MinetraToolService

    ''' <summary>
    ''' The client of the Minetra tool service at its first address (setting
    ''' eFacturasCore_MinetraToolService_Service1). The service answers the same operations as the one
    ''' MinetraMxToolService.Service1 calls at the second address, so this client is that one pointed
    ''' at this address.
    ''' </summary>
    Public Class Service1
        Inherits MinetraMxToolService.Service1

        Public Sub New()
            MyBase.New()
            Me.Url = My.MySettings.Default.eFacturasCore_MinetraToolService_Service1
        End Sub

    End Class

End Namespace
