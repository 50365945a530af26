' Defines two small holders of identification data, CLS_Receptor and CLS_Propietario, whose string
' fields all start empty. CLS_Receptor also carries a CLS_Domicilio that is created with the
' instance, so it is present until a setter replaces it. Each class lists its keys in its own
' nested Fields class.
Namespace EntityObjects.Complementos
Public Class CLS_Receptor
    Private _Curp As String = String.Empty
    Private _NumRegIdTrib As String = String.Empty
    Private _Domicilio As New CLS_Domicilio

    Public Property Curp() As String
        Get
            Return Me._Curp
        End Get
        Set(ByVal value As String)
            Me._Curp = value
        End Set
    End Property

    Public Property NumRegIdTrib() As String
        Get
            Return Me._NumRegIdTrib
        End Get
        Set(ByVal value As String)
            Me._NumRegIdTrib = value
        End Set
    End Property

    Public Property Domicilio() As CLS_Domicilio
        Get
            Return Me._Domicilio
        End Get
        Set(ByVal value As CLS_Domicilio)
            Me._Domicilio = value
        End Set
    End Property

    ''' <summary>
    ''' Keys carry a Receptor prefix, so they stay distinct from CLS_Propietario's
    ''' PropietarioNumRegIdTrib even though both classes have a NumRegIdTrib property. Domicilio has
    ''' no key here.
    ''' </summary>
    Public Class Fields
        Public Const Curp = "ReceptorCurp"
        Public Const NumRegIdTrib = "ReceptorNumRegIdTrib"
    End Class
End Class

Public Class CLS_Propietario
    Private _NumRegIdTrib As String = String.Empty
    Private _ResidenciaFiscal As String = String.Empty

    Public Property NumRegIdTrib() As String
        Get
            Return Me._NumRegIdTrib
        End Get
        Set(ByVal value As String)
            Me._NumRegIdTrib = value
        End Set
    End Property

    Public Property ResidenciaFiscal() As String
        Get
            Return Me._ResidenciaFiscal
        End Get
        Set(ByVal value As String)
            Me._ResidenciaFiscal = value
        End Set
    End Property

    Public Class Fields
        Public Const PropietarioNumRegIdTrib = "PropietarioNumRegIdTrib"
        Public Const ResidenciaFiscal = "ResidenciaFiscal"
    End Class

End Class
End Namespace
