Namespace Entity
''' <summary>
''' Totals of the payments of one operation (payment complement 2.0): withheld and transferred
''' taxes by rate, and the total paid. One row of the totals book.
''' </summary>
Public Class CLS_PagosTotales
    Public Property Id As Integer
    Public Property TotalRetencionesIVA As Decimal
    Public Property TotalRetencionesISR As Decimal
    Public Property TotalRetencionesIEPS As Decimal
    Public Property TotalTrasladosBaseIVA0 As Decimal
    Public Property TotalTrasladosBaseIVA8 As Decimal
    Public Property TotalTrasladosBaseIVA16 As Decimal
    Public Property TotalTrasladosBaseIVAExento As Decimal
    Public Property TotalTrasladosImpuestoIVA0 As Decimal
    Public Property TotalTrasladosImpuestoIVA8 As Decimal
    Public Property TotalTrasladosImpuestoIVA16 As Decimal
    Public Property MontoTotalPagos As Decimal
    Public Property OperacionId As Integer

    ''' <summary>
    ''' Column names of the totals book; the data layer hands it out as FieldName7.
    ''' </summary>
    Public Class FieldNames
    End Class
End Class
End Namespace
