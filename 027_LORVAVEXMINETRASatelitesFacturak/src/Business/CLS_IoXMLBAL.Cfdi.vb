Namespace Business

    Partial Public Class CLS_IoXMLBAL

        ' The names of the CFDI's nodes that RemoveComplementosNode looks for (matched as parts of
        ' the node names, case aside): the complement, the SAT stamp (in invoices and in payment
        ' receipts), the related-documents and bank sections kept beside it, and the bank concepts.
        Private Const CFDI_ComplementoNode As String = "Complemento"
        Private Const CFDI_TimbreFiscalNODE As String = "TimbreFiscalDigital"
        Private Const REP_TimbreFiscalNODE As String = "TimbreFiscal"
        Private Const CFDI_CFDiEdMNODE As String = "CFDiEdM"
        Private Const CFDI_BancosNode As String = "Bancos"
        Private Const Banco As String = "Banco"
        Private Const CFDI_ConceptoBancarioNODE As String = "ConceptoBancario"

        ''' <summary>The CFDI's discount (0 when it states none).</summary>
        Private Shared Function getDescuento(ByVal Comprobante As EntityObjects.cfdv3_3.Comprobante) As Decimal
            Return If(Comprobante.DescuentoSpecified, Comprobante.Descuento, 0D)
        End Function

        Private Shared Function getDescuento(ByVal Comprobante As EntityObjects.cfdv3_2.Comprobante) As Decimal
            Return If(Comprobante.descuentoSpecified, Comprobante.descuento, 0D)
        End Function

    End Class
End Namespace
