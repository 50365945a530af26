Namespace BusinessLayer

    Partial Public Class CLS_QRCodeBAL

        ''' <summary>The mode a window names for the Direction it passes: the SAT's receipts of AuditaNET, 2, as its other windows pass it.</summary>
        Public Enum QRCodeModesEnum
            AUDITANETSAT = 2
        End Enum

        ''' <summary>
        ''' Stores the QR code of a receipt downloaded from the SAT (book BookId, record Id), whose issuer is RfcEmisor
        ''' (not the company, as in the overload without it); the exchange rate, CFDI version and seal don't enter the
        ''' verification expression. Returns the stored row's Id.
        ''' </summary>
        Public Function BuildAndInsertQRCode(ByVal BookId As Integer, ByVal Id As Integer, ByVal Total As Double, ByVal TipoDeCambio As Double,
                                             ByVal VersionCFDI As String, ByVal SelloCFD As String, ByVal RfcEmisor As String, ByVal RfcReceptor As String,
                                             ByVal UUID As String, ByVal Direction As Integer) As Integer
            Return InsertQRCode(BookId, Id, CType(Direction, CLS_ComprobanteInfo.eCFDDirection), RfcEmisor, RfcReceptor, CDec(Total), UUID)
        End Function

        ''' <summary>Deletes the QR codes of several records of the book, their Ids comma-joined as the reports take them; 1 when every delete ran.</summary>
        Public Overloads Function DeleteQRCode(ByVal BookId As Integer, ByVal Ids As String) As Integer
            Dim Result As Integer = 1
            For Each Id As String In Ids.Split(","c)
                Result = Math.Min(Result, dq.DeleteQRCode(BookId, CInt(Id)))
            Next
            Return Result
        End Function

    End Class

End Namespace
