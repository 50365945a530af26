Namespace EntityObjects.Complementos
''' <summary>
''' A document related to a payment, as an interface file or table gives it.
''' </summary>
Public Class CLS_InterphaseDoctoRelacionado
    Public Property Extranumerico As Decimal
    Public Property Extranumerico10 As Decimal
    Public Property Extranumerico2 As Decimal
    Public Property Extranumerico3 As Decimal
    Public Property Extranumerico4 As Decimal
    Public Property Extranumerico5 As Decimal
    Public Property Extranumerico6 As Decimal
    Public Property Extranumerico7 As Decimal
    Public Property Extranumerico8 As Decimal
    Public Property Extranumerico9 As Decimal
    Public Property Folio As String = String.Empty
    Public Property IdDocumento As String = String.Empty
    Public Property ImpPagado As Decimal
    Public Property ImpSaldoAnt As Decimal
    Public Property ImpSaldoInsoluto As Decimal
    Public Property MetodoDePagoDR As String = String.Empty
    Public Property MonedaDR As String = String.Empty
    Public Property NoDeControl As String = String.Empty
    Public Property NumParcialidad As Integer
    Public Property Observaciones As String = String.Empty
    Public Property Observaciones10 As String = String.Empty
    Public Property Observaciones2 As String = String.Empty
    Public Property Observaciones3 As String = String.Empty
    Public Property Observaciones4 As String = String.Empty
    Public Property Observaciones5 As String = String.Empty
    Public Property Observaciones6 As String = String.Empty
    Public Property Observaciones7 As String = String.Empty
    Public Property Observaciones8 As String = String.Empty
    Public Property Observaciones9 As String = String.Empty
    Public Property Serie As String = String.Empty
    Public Property TipoCambioDR As Decimal
End Class
End Namespace
