' Holds a receiver's Curp and NumRegIdTrib as text, starting as String.Empty, together with a
' CLS_DomicilioReceptor object. FieldNames and Fields give names only for the two text values; the
' address has no entry in either.
Namespace Entity
Public Class CLS_Receptor

    Dim _curp As String = String.Empty
    Public Property Curp() As String
        Get
            Return _curp
        End Get
        Set(ByVal value As String)
            _curp = value
        End Set
    End Property

    Dim _numRegIdTrib As String = String.Empty
    Public Property NumRegIdTrib() As String
        Get
            Return _numRegIdTrib
        End Get
        Set(ByVal value As String)
            _numRegIdTrib = value
        End Set
    End Property

    ''' <summary>
    ''' A new CLS_DomicilioReceptor is created with each CLS_Receptor, so callers can fill its
    ''' members without creating one. The setter replaces it with the object it is given, which may
    ''' be Nothing.
    ''' </summary>
    Dim _domicilio As New CLS_DomicilioReceptor
    Public Property Domicilio() As CLS_DomicilioReceptor
        Get
            Return _domicilio
        End Get
        Set(ByVal value As CLS_DomicilioReceptor)
            _domicilio = value
        End Set
    End Property

    Public Class FieldNames
        Public Overridable ReadOnly Property Curp As String
            Get
                Return p.a(917188253)
            End Get
        End Property
        Public Overridable ReadOnly Property NumRegIdTrib As String
            Get
                Return p.a(917065182)
            End Get
        End Property
    End Class

    Public Class Fields

        ''' <summary>
        ''' Both constant values carry the Receptor prefix, while the member names do not, for
        ''' example Curp maps to "ReceptorCurp".
        ''' </summary>
        Public Const Curp As String = "ReceptorCurp"
        Public Const NumRegIdTrib As String = "ReceptorNumRegIdTrib"

    End Class

End Class
End Namespace
