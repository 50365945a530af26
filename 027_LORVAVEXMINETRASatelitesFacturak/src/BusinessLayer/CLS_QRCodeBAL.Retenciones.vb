Namespace BusinessLayer

    Partial Class CLS_QRCodeBAL

        ''' <summary>
        ''' The same for a retention CFDI: issuer, national receiver's RFC (or the foreign one's tax id),
        ''' total of the operation and fiscal folio of the stamped retention.
        ''' </summary>
        Public Function BuildAndInsertQRCode(ByVal Retencion As CFDLib.Entities.Retenciones.RetencionesEntity) As Integer
            Dim Receptor As String = String.Empty
            If Retencion.Receptor IsNot Nothing Then
                Receptor = If(Retencion.Receptor.Nacional IsNot Nothing, Retencion.Receptor.Nacional.RFCRecep,
                              If(Retencion.Receptor.Extranjero IsNot Nothing, Retencion.Receptor.Extranjero.NumRegIdTrib, String.Empty))
            End If
            Return InsertQRCode(Retencion.Retenciones.BookId, Retencion.Retenciones.Id, CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas,
                                If(Retencion.Emisor Is Nothing, String.Empty, Retencion.Emisor.RFCEmisor), Receptor,
                                If(Retencion.Totales Is Nothing, 0D, Retencion.Totales.MontoTotOperacion), Retencion.Retenciones.UUID)
        End Function

    End Class

End Namespace
