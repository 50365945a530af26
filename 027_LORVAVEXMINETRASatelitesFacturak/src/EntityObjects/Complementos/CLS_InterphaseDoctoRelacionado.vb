Namespace EntityObjects.Complementos
''' <summary>
''' A document related to a payment, as an interface file or table gives it.
''' </summary>
Public Class CLS_InterphaseDoctoRelacionado
End Class
End Namespace
