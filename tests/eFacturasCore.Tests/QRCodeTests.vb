Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

''' <summary>The QR codes of the invoices (eFact_QRCode), as the installer's book stores them.</summary>
Public Class QRCodeTests
    Implements IClassFixture(Of FacturakProject)

    Private ReadOnly Project As FacturakProject

    Public Sub New(ByVal Project As FacturakProject)
        Me.Project = Project
    End Sub

    <Fact>
    Public Sub AStoredQRCodeIsFoundByItsInvoice()
        Dim Table As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Project.ConnectionString}.GetHeaderTableName(CLS_QRCodeDAO.BookName)
        LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("INSERT INTO [{0}] (Num_Doc, CVE_ENC, ComprobanteBookId, ComprobanteId, Direction) VALUES (1, 1, 7, 41, 0)", Table), Project.ConnectionString)
        Dim QRCodes As New CLS_QRCodeDAO With {.ConnectionString = Project.ConnectionString}

        Assert.True(QRCodes.QRCodeExists(41, 7, 0))
        Assert.False(QRCodes.QRCodeExists(42, 7, 0))
    End Sub
End Class
