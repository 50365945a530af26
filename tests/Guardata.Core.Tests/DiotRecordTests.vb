Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.DIOT
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.DIOT
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.DIOT

''' <summary>
''' A customs declaration's difference of contributions (book
''' gAduana_DiferenciasContribucionesPedimento), read back by its number, changed and written again.
''' </summary>
Public Class DiotRecordTests
    Implements IClassFixture(Of GuardataProject)

    Public Sub New(ByVal Project As GuardataProject)
    End Sub

    Private Class DiotBooks
        Inherits CLS_AssemblyStructure
        Public Overrides Function GetAssemblyName() As String
            Return LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_Guardata.m_AssemblyName
        End Function
        Public Overrides Function GetDefaultBookStruct() As List(Of CLS_BookStructure)
            Return New List(Of CLS_BookStructure) From {New CLS_DiferenciasContribucionesPedimento_BAL().GetBookStructure(GetAssemblyName())}
        End Function
    End Class

    <Fact>
    Public Sub AChangedDeclarationIsWrittenOverTheOneReadBack()
        Call New DiotBooks().ExecuteAssemblyBookStructure()
        Dim Id As Integer = New CLS_DiferenciasContribucionesPedimento_BAL().Save(New CLS_DiferenciasContribucionesPedimento_Info With {.Clave = "A1", .Pedimento = "1000001", .ImportePago = 100, .FechaPagoReal = #3/1/2024#})
        Dim Data As New CLS_DiferenciasContribucionesPedimento_DAL()
        Dim Info As CLS_DiferenciasContribucionesPedimento_Info = Data.GetEntityObject(Id)
        Info.ImportePago = 250
        Data.Update(Info)
        Assert.Equal(250.0, Data.GetEntityObject(Id).ImportePago)
    End Sub
End Class
