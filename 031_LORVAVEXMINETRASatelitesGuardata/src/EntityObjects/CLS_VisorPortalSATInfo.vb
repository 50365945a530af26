Namespace EntityObjects
    ''' <summary>
    ''' One period of the SAT portal's income viewer (book VisorIngresoPortalSAT): counts of valid and
    ''' cancelled CFDI and their amounts. Id is the document number (NUM_DOC).
    ''' </summary>
    Public Class CLS_VisorPortalSATInfo
        Public Property Id As Integer
        Public Property Ejercicio As Integer
        Public Property Periodo As String = String.Empty
        Public Property Vigentes As Integer
        Public Property Cancelados As Integer
        Public Property Total As Integer
        Public Property Subtotal As Double
        Public Property Descuento As Double
        Public Property Retenido_ISR As Double
        Public Property Retenido_IVA As Double
        Public Property Retenido_IEPS As Double
        Public Property Retenido_Total As Double
        Public Property Traslado_IVA As Double
        Public Property Traslado_IEPS As Double
        Public Property Traslado_Total As Double
    End Class
End Namespace
