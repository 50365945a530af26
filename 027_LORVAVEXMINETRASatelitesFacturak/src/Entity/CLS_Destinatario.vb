' Holds a recipient: NumRegIdTrib, Rfc, Curp and Nombre as text, plus a Domicilio object of type
' EntityObjects.Complementos.CLS_Domicilio. Every column name carries the Destinatario prefix, so
' Rfc reads DestinatarioRfc rather than a bare Rfc column. Domicilio has no column name in either
' set and is held as a separate object.
Namespace Entity
Public Class CLS_Destinatario
    Private _NumRegIdTrib As String = String.Empty
    Private _Rfc As String = String.Empty
    Private _Curp As String = String.Empty
    Private _Nombre As String = String.Empty
    ''' <summary>
    ''' Created together with the recipient, so Domicilio is Nothing only if a caller assigns
    ''' Nothing. It is the Complementos type, not CLS_DomicilioDestinatario, although that class's
    ''' columns use the same Destinatario prefix.
    ''' </summary>
    Private _Domicilio As New EntityObjects.Complementos.CLS_Domicilio

    Public Property NumRegIdTrib() As String
        Get
            Return _NumRegIdTrib
        End Get
        Set(ByVal value As String)
            _NumRegIdTrib = value
        End Set
    End Property

    Public Property Rfc() As String
        Get
            Return _Rfc
        End Get
        Set(ByVal value As String)
            _Rfc = value
        End Set
    End Property

    Public Property Curp() As String
        Get
            Return _Curp
        End Get
        Set(ByVal value As String)
            _Curp = value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
        End Set
    End Property

    Public Property Domicilio() As EntityObjects.Complementos.CLS_Domicilio
        Get
            Return _Domicilio
        End Get
        Set(ByVal value As EntityObjects.Complementos.CLS_Domicilio)
            _Domicilio = value
        End Set
    End Property

    ''' <summary>
    ''' FieldNames and Fields carry identical strings for the four text properties, and any change
    ''' to one set must be repeated in the other.
    ''' </summary>
    Public Class FieldNames
        Public Overridable ReadOnly Property NumRegIdTrib() As String
            Get
                Return "DestinatarioNumRegIdTrib"
            End Get
        End Property

        Public Overridable ReadOnly Property Rfc() As String
            Get
                Return "DestinatarioRfc"
            End Get
        End Property

        Public Overridable ReadOnly Property Curp() As String
            Get
                Return "DestinatarioCurp"
            End Get
        End Property

        Public Overridable ReadOnly Property Nombre() As String
            Get
                Return "DestinatarioNombre"
            End Get
        End Property
    End Class

    Public Class Fields
        Public Const NumRegIdTrib As String = "DestinatarioNumRegIdTrib"
        Public Const Rfc As String = "DestinatarioRfc"
        Public Const Curp As String = "DestinatarioCurp"
        Public Const Nombre As String = "DestinatarioNombre"
    End Class

End Class
End Namespace
