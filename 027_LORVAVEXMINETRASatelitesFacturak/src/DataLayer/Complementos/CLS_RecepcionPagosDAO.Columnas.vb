Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.Complementos

    Partial Public Class CLS_RecepcionPagosDAO

        ''' <summary>
        ''' The columns of the invoices that payments settle, as the month's sales invoices
        ''' (sub_SrvFacturak_Buqueda_Detalle_Venta_Facturas_Year_Month) give them: the invoice's id,
        ''' UUID, series, folio, date, client RFC, total and balance, and whether a payment settles it.
        ''' </summary>
        Public Shared ReadOnly Columnas_Pagos_Data As String() = {"ID_HeaderComprobante", "UUID", "SERIE", "FOLIO", "FECHA", "RFC", "TOTAL", "SALDO", "PAGADA"}

    End Class
End Namespace
