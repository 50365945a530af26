' Holds one record of contribution differences for a pedimento, keyed by the same Clave, Patente,
' Pedimento and SeccionAduanera fields as the other records, with FieldNames naming each column.
Namespace EntityObjects.DIOT
Public Class CLS_DiferenciasContribucionesPedimento_Info

    Public Property Id() As Integer

    Public Property Clave As String
    Public Property Patente As String
    Public Property Pedimento As String
    Public Property SeccionAduanera As String
    ''' <summary>
    ''' ClaveContribucion, FormaPago and ImportePago are Doubles that read 0 when unset, so a real 0
    ''' cannot be told from a missing value.
    ''' </summary>
    Public Property ClaveContribucion As Double
    Public Property FormaPago As Double
    Public Property ImportePago As Double
    Public Property TipoPedimento As String
    Public Property FechaPagoReal As Date

    Public Class FieldNames
        Public Const Id As String = "Num_Doc"
        Public Const Clave As String = "Clave"
        Public Const Patente As String = "Patente"
        Public Const Pedimento As String = "Pedimento"
        Public Const SeccionAduanera As String = "SeccionAduanera"
        Public Const ClaveContribucion As String = "ClaveContribucion"
        Public Const FormaPago As String = "FormaPago"
        Public Const ImportePago As String = "ImportePago"
        Public Const TipoPedimento As String = "TipoPedimento"
        Public Const FechaPagoReal As String = "FechaPagoReal"
    End Class

End Class
End Namespace
