' Pairs an `Insert` and an `Update` for each level of a payment complement, each passing its
' entity straight to `_RecepcionPagosDAO` and returning that object's integer unchanged. The
' unnumbered pair handles the whole reception record. Suffixes 2 to 6 handle payments, related
' documents, tax groups, retentions and transfers.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos


Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos

    Partial Public Class CLS_RecepcionPagosBAL

#Region "Public Methods"

        Public Function Insert(ByVal RecepcionPagos As CLS_RecepcionPagosInfo) As Integer
            Return _RecepcionPagosDAO.Insert(RecepcionPagos)
        End Function
        Public Function Update(ByVal RecepcionPagos As CLS_RecepcionPagosInfo) As Integer
            Return _RecepcionPagosDAO.Update(RecepcionPagos)
        End Function
        Public Function Insert2(ByVal Pago As CLS_Pago) As Integer
            Return _RecepcionPagosDAO.Insert2(Pago)
        End Function
        Public Function Update2(ByVal Pago As CLS_Pago) As Integer
            Return _RecepcionPagosDAO.Update2(Pago)
        End Function

        Public Function Insert3(ByVal Doc As CLS_DoctoRelacionado) As Integer
            Return _RecepcionPagosDAO.Insert3(Doc)
        End Function
        ''' <summary>
        ''' `UpdatePagoGen` in the Consultas part calls this for each matched document. A zero
        ''' returned here makes that method stop and return 0.
        ''' </summary>
        Public Function Update3(ByVal Doc As CLS_DoctoRelacionado) As Integer
            Return _RecepcionPagosDAO.Update3(Doc)
        End Function

        Public Function Insert4(ByVal Impuestos As CLS_Impuestos) As Integer
            Return _RecepcionPagosDAO.Insert4(Impuestos)
        End Function
        Public Function Update4(ByVal Impuestos As CLS_Impuestos) As Integer
            Return _RecepcionPagosDAO.Update4(Impuestos)
        End Function
        Public Function Insert5(ByVal Retencion As CLS_Retencion) As Integer
            Return _RecepcionPagosDAO.Insert5(Retencion)
        End Function
        Public Function Update5(ByVal Retencion As CLS_Retencion) As Integer
            Return _RecepcionPagosDAO.Update5(Retencion)
        End Function
        Public Function Insert6(ByVal Traslado As CLS_Traslado) As Integer
            Return _RecepcionPagosDAO.Insert6(Traslado)
        End Function
        Public Function Update6(ByVal Traslado As CLS_Traslado) As Integer
            Return _RecepcionPagosDAO.Update6(Traslado)
        End Function

#End Region

    End Class

End Namespace
