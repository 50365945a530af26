Namespace EntityObjects.cfdv4
    ''' <summary>
    ''' A CFDI 4.0 (SAT schema cfdv40). The first commit names only its XML namespace, by which the
    ''' imports tell 4.0 documents apart; no code reads its nodes.
    ''' </summary>
    Partial Public Class Comprobante
        Public Const [Namespace] As String = "http://www.sat.gob.mx/cfd/4"
    End Class
End Namespace
