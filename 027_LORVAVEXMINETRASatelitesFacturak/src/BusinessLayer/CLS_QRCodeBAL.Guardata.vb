Namespace BusinessLayer

    Partial Public Class CLS_QRCodeBAL

        ''' <summary>
        ''' Stores the QR code of an imported receipt of the Guardata program (book BookId, record Id), issued by the
        ''' company to RfcReceptor; the verification expression is this class's (issuer, receiver, total, UUID),
        ''' which the exchange rate, CFDI version and seal don't enter. Returns the stored row's Id.
        ''' </summary>
        Public Function BuildAndInsertQRCode(ByVal BookId As Integer, ByVal Id As Integer, ByVal Total As Decimal, ByVal TipoDeCambio As Decimal,
                                             ByVal VersionCFDI As String, ByVal SelloCFD As String, ByVal RfcReceptor As String, ByVal UUID As String,
                                             ByVal Direction As Integer) As Integer
            Dim Compania = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = ConnectionString}.GetCompaniaInfo()
            Return InsertQRCode(BookId, Id, CType(Direction, CLS_ComprobanteInfo.eCFDDirection), If(Compania Is Nothing, String.Empty, Compania.Rfc), RfcReceptor, Total, UUID)
        End Function

    End Class

End Namespace
