Namespace EntityObjects
    ''' <summary>
    ''' One month of the Visores SAT book (VisoresSAT_ENC): the counts and amounts of one year, direction,
    ''' CFDI type and tax regime. Id is the document number (NUM_DOC).
    ''' </summary>
    Public Class CLS_VisoresSATInfo

        Public Enum OrigenSATEnum
            Emitidas
            Recibidas
        End Enum

        Public Enum CFDITipoEnum
            Ingreso
            Egreso
            Pago
        End Enum

        Public Property Id As Integer
        Public Property Ejercicio As Integer
        Public Property FacturaDireccion As String = String.Empty
        Public Property CFDITipo As String = String.Empty
        Public Property Regimen As String = String.Empty
        Public Property Periodo As String = String.Empty
        Public Property Canceladas As Integer
        Public Property Vigentes As Integer
        Public Property CFDITotal As Integer
        Public Property Subtotal As Decimal
        Public Property Descuento As Decimal
        Public Property SubtotalNeto As Decimal
        Public Property Total As Decimal
        Public Property IngresosCobradosSinImpuestos As Decimal
        Public Property ImportePagadoSinImpuestos As Decimal
        Public Property ImportePagado As Decimal
        Public Property RetISR As Decimal
        Public Property RetIVA As Decimal
        Public Property RetIEPS As Decimal
        Public Property RetTotal As Decimal
        Public Property TrasIVABaseNoObjeto As Decimal
        Public Property TrasIVABaseExento As Decimal
        Public Property TrasIVABase0 As Decimal
        Public Property TrasIVABase8 As Decimal
        Public Property TrasIVABase16 As Decimal
        Public Property TrasIVAImpuesto8 As Decimal
        Public Property TrasIVAImpuesto16 As Decimal
        Public Property TrasIVA As Decimal
        Public Property TrasIEPSBase As Decimal
        Public Property TrasIEPSImpuesto As Decimal
        Public Property TrasTotal As Decimal

        Public Class FieldNames
            Public Const Id As String = "NUM_DOC"
            Public Const Ejercicio As String = "EJERCICIO"
            Public Const FacturaDireccion As String = "FACTURA_DIRECCION"
            Public Const CFDITipo As String = "CFDI_TIPO"
            Public Const Regimen As String = "REGIMEN"
            Public Const Periodo As String = "PERIODO"
            Public Const Canceladas As String = "CANCELADAS"
            Public Const Vigentes As String = "VIGENTES"
            Public Const CFDITotal As String = "CFDI_TOTAL"
            Public Const Subtotal As String = "SUBTOTAL"
            Public Const Descuento As String = "DESCUENTO"
            Public Const SubtotalNeto As String = "SUBTOTAL_NETO"
            Public Const Total As String = "TOTAL"
            Public Const IngresosCobradosSinImpuestos As String = "INGRESOS_COBRADOS_SIN_IMPUESTOS"
            Public Const ImportePagadoSinImpuestos As String = "IMPORTE_PAGADO_SIN_IMPUESTOS"
            Public Const ImportePagado As String = "IMPORTE_PAGADO"
            Public Const RetISR As String = "RET_ISR"
            Public Const RetIVA As String = "RET_IVA"
            Public Const RetIEPS As String = "RET_IEPS"
            Public Const RetTotal As String = "RET_TOTAL"
            Public Const TrasIVABaseNoObjeto As String = "TRAS_IVA_BASE_NO_OBJETO"
            Public Const TrasIVABaseExento As String = "TRAS_IVA_BASE_EXENTO"
            Public Const TrasIVABase0 As String = "TRAS_IVA_BASE_0"
            Public Const TrasIVABase8 As String = "TRAS_IVA_BASE_8"
            Public Const TrasIVABase16 As String = "TRAS_IVA_BASE_16"
            Public Const TrasIVAImpuesto8 As String = "TRAS_IVA_IMPUESTO_8"
            Public Const TrasIVAImpuesto16 As String = "TRAS_IVA_IMPUESTO_16"
            Public Const TrasIVA As String = "TRAS_IVA"
            Public Const TrasIEPSBase As String = "TRAS_IEPS_BASE"
            Public Const TrasIEPSImpuesto As String = "TRAS_IEPS_IMPUESTO"
            Public Const TrasTotal As String = "TRAS_TOTAL"
        End Class

    End Class
End Namespace
