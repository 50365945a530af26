Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

''' <summary>The withholdings' buttons on the subset of their view, as eFacturas' installer adds them.</summary>
Public Class RetencionButtonsTests
    Implements IClassFixture(Of FacturakProject)

    Private ReadOnly Project As FacturakProject

    Public Sub New(ByVal Project As FacturakProject)
        Me.Project = Project
    End Sub

    <Fact>
    Public Sub EachSubsetButtonKeepsItsOwnIcon()
        Dim Retenciones As New CLS_RetencionesBAL
        Retenciones.GetOrCreateView(CLS_RetencionesBAL.m_ViewName)
        Dim Subset As CLS_SubsetInfo = Retenciones.GetOrCreateSubset(CLS_RetencionesBAL.m_ViewName)
        Retenciones.AddVisualizarRPTRetnecionButtonToSubset(Subset.Id)

        Dim Buttons As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button
        Dim Added As List(Of CLS_ButtonInfo) = Buttons.FindBy(New CLS_ButtonInfo With {.IdConfiguracion = Subset.Id, .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Subsets.ToString})
        Assert.Equal(5, Added.Count)
        Assert.All(Added, Sub(Button) Assert.NotEmpty(Buttons.DownloadIconImageFile(Button.Id)))
    End Sub
End Class
