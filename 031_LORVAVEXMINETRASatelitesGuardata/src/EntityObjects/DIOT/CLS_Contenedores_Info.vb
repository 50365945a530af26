' Plain data holder for one container row of a pedimento, with FieldNames supplying a string name
' for each property; every name matches its property except Id.
#Region "Imports"
#End Region

Namespace EntityObjects.DIOT

    Public Class CLS_Contenedores_Info

        Public Property Id As Integer
        Public Property Clave As String
        Public Property Patente As String
        Public Property Pedimento As String
        Public Property SeccionAduanera As String
        Public Property NumContenedor As String
        ''' <summary>
        ''' The container type is held as a Double, unlike the string NumContenedor.
        ''' </summary>
        Public Property TipoContenedor As Double
        Public Property FechaPagoReal As Date

        Public Class FieldNames
            ''' <summary>
            ''' The name for Id is Num_Doc rather than Id.
            ''' </summary>
            Public Const Id As String = "Num_Doc"
            Public Const Clave As String = "Clave"
            Public Const Patente As String = "Patente"
            Public Const Pedimento As String = "Pedimento"
            Public Const SeccionAduanera As String = "SeccionAduanera"
            Public Const NumContenedor As String = "NumContenedor"
            Public Const TipoContenedor As String = "TipoContenedor"
            Public Const FechaPagoReal As String = "FechaPagoReal"
        End Class

    End Class

End Namespace
