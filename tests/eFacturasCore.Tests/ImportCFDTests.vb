Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

''' <summary>
''' The NH client's purchase-order number in the text of a received CFD's PDF, read after one of
''' its keywords.
''' </summary>
Public Class ImportCFDTests

    <Fact>
    Public Sub TheOrderNumberAfterItsKeywordIsRead()
        Dim PdfText As String = "FACTURA A 1520" & vbCrLf & "ORDEN DE COMPRA 4500123456" & vbCrLf & "TOTAL 1,160.00"

        Assert.Equal("4500123456", New CLS_ImportCFDBAL().FindOCNHByKeyWord(PdfText, "ORDEN DE COMPRA", 0))
    End Sub

End Class
