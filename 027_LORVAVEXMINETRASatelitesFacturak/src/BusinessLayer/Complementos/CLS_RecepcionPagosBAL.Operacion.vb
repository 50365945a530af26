Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos
    ''' <summary>
    ''' The payment CFDI and the payment's journal entry that an invoice paid at once gets (Facturak's
    ''' operations call them): built through the forms the code already holds.
    ''' </summary>
    Partial Public Class CLS_RecepcionPagosBAL

        ''' <summary>The payment CFDI of an operation with its payments, built and sealed by Facturak's complement class and left unstamped.</summary>
        Public Function CreateCfdSinTimbrar(ByVal OperacionInfo As CLS_OperacionInfo, ByVal Pagos As List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago), ByVal TempPath As String) As CLS_ComprobanteInfo
            Return New Business.CLS_ComplementosPagosBAL With {.ConnectionString = ConnectionString}.CreateCfdWithLorvavexLibrary2(OperacionInfo, Pagos, False)
        End Function

        ''' <summary>The journal entry of a payment (or of its cancellation); returns its folio, empty when none was recorded.</summary>
        Public Function GenerarPolizaPago(ByVal Pago As CLS_Pago, ByVal EsCancelacion As Boolean, Optional ByVal IdCliente As Integer = 0, Optional ByVal Transaccion As Object = Nothing) As String
            Return GenerarPolizaPago_DorlaTixEntityObject(Pago, EsCancelacion)
        End Function

        Public Function GenerarPolizaPago_DorlaTix(ByVal Pago As CLS_Pago, ByVal EsCancelacion As Boolean, ByVal IdCliente As Integer) As String
            Return GenerarPolizaPago_DorlaTixEntityObject(Pago, EsCancelacion)
        End Function

    End Class
End Namespace
