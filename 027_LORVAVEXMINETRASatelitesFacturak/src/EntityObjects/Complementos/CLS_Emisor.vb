' Pairs an issuer Curp string with a CLS_Domicilio address. Each instance creates its own address
' object up front, so Domicilio stays non-Nothing unless a caller assigns Nothing.
Namespace EntityObjects.Complementos

    Public Class CLS_Emisor
        Public Class Fields
            ''' <summary>
            ''' The name string is "EmisorCurp", not "Curp".
            ''' </summary>
            Public Const Curp As String = "EmisorCurp"
        End Class
        Private _Curp As String = String.Empty
        Public Property Curp As String
            Get
                Return _Curp
            End Get
            Set(ByVal value As String)
                _Curp = value
            End Set
        End Property
        Private _Domicilio As New CLS_Domicilio
        Public Property Domicilio As CLS_Domicilio
            Get
                Return _Domicilio
            End Get
            Set(ByVal value As CLS_Domicilio)
                _Domicilio = value
            End Set
        End Property
    End Class

End Namespace
