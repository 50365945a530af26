' Describes the invoice issuer as a Curp string and a CLS_DomicilioEmisor address. Fields gives
' Curp the constant "EmisorCurp", and FieldNames derives its name through CodificaEnigma, as the
' address classes do.
Namespace Entity
    Public Class CLS_Emisor
        Private m_Curp As String = String.Empty
        Private m_Domicilio As CLS_DomicilioEmisor = New CLS_DomicilioEmisor

        Public Property Curp() As String
            Get
                Return Me.m_Curp
            End Get
            Set(ByVal Value As String)
                Me.m_Curp = Value
            End Set
        End Property

        ''' <summary>
        ''' Starts as a new empty address. The setter stores the caller's reference as is and
        ''' accepts Nothing.
        ''' </summary>
        Public Property Domicilio() As CLS_DomicilioEmisor
            Get
                Return m_Domicilio
            End Get
            Set(ByVal value As CLS_DomicilioEmisor)
                m_Domicilio = value
            End Set
        End Property

        Public Class Fields
            Public Const Curp As String = "EmisorCurp"
        End Class

        Public Class FieldNames
            Public Overridable ReadOnly Property Curp() As String
                Get
                    Return MinetraLogic.Common.CodificaEnigma("Curp", -12)
                End Get
            End Property

        End Class

    End Class
End Namespace
