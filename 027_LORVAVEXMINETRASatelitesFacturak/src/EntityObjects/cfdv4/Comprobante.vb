Namespace EntityObjects.cfdv4
    ''' <summary>
    ''' Root of the CFDI 4.0 schema; the satellite reads only its namespace, to tell a 4.0 document
    ''' (the first commit lacks the class; written from its callers).
    ''' </summary>
    Partial Public Class Comprobante
        Public Const [Namespace] As String = "http://www.sat.gob.mx/cfd/4"
    End Class
End Namespace
