Namespace EntityObjects
''' <summary>
''' A kind of digitized document.
''' </summary>
Public Class CLS_DigitalDoctosTiposInfo
    Public Property ClaveDocto As String = String.Empty
    Public Property ClavePadre As String = String.Empty
    Public Property CveEquivalencia_ERP As String = String.Empty
    Public Property Descripcion As String = String.Empty
    Public Property Id As Integer
End Class
End Namespace
