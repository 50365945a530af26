''' <summary>
''' The received payments' buttons (CLS_RecepcionPagosBAL.AddBotonesVisualesToSubsetPagosRecibidos):
''' each button's icon is stored under that button, the last one with an icon too.
''' </summary>
Public Class PaymentButtonsTests
    Implements IClassFixture(Of FacturakProject)

    Public Sub New(ByVal Project As FacturakProject)
    End Sub

    <Fact>
    Public Sub TheSendToGuardataButtonGetsItsIcon()
        Dim Integrator As Integer = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL().GetOrCreateDefaultIntegrador().Id
        Call New LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos.CLS_RecepcionPagosBAL().AddBotonesVisualesToSubsetPagosRecibidos(Integrator)

        Dim Processes As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button()
        Dim Send = Processes.FindBy(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo With {.IdConfiguracion = Integrator, .Prompt = "Enviar a Guardata"}).Single()
        Assert.NotEmpty(Processes.DownloadIconImageFile(Send.Id))
    End Sub
End Class
