' Holds one dated entry of a pedimento: the four shared key fields, a TipoFecha string and two
' Dates, with FieldNames naming each column.
Namespace EntityObjects.DIOT
Public Class CLS_FechaPedimento_Info

    Public Property Id() As Integer
    Public Property Clave As String
    Public Property Patente As String
    Public Property Pedimento As String
    Public Property SeccionAduanera As String
    Public Property TipoFecha As String
    ''' <summary>
    ''' Unlike the other pedimento records it has no FechaPagoReal; both Dates read Date.MinValue
    ''' when unset.
    ''' </summary>
    Public Property FechaOperacion As Date
    Public Property FechaValidacionPagoR As Date

    Public Class FieldNames
        Public Const Id As String = "Num_Doc"
        Public Const Clave As String = "Clave"
        Public Const Patente As String = "Patente"
        Public Const Pedimento As String = "Pedimento"
        Public Const SeccionAduanera As String = "SeccionAduanera"
        Public Const TipoFecha As String = "TipoFecha"
        Public Const FechaOperacion As String = "FechaOperacion"
        Public Const FechaValidacionPagoR As String = "FechaValidacionPagoR"
    End Class

End Class
End Namespace
