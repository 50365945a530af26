Namespace EntityObjects.Complementos
''' <summary>
''' The property-tax account of a third-party item (complement "por cuenta de terceros").
''' </summary>
Public Class CLS_CuentaPredial
    Public Property NumeroPredial As String = String.Empty
End Class
End Namespace
