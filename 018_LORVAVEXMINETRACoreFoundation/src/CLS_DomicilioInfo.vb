''' <summary>
''' Postal address record. Every part is a separate string property, so callers can set and read
''' each piece on its own.
''' </summary>
Public Class CLS_DomicilioInfo
    ''' <summary>
    ''' The backing fields are hidden from the debugger, so watch windows list each value only once,
    ''' through its public property.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _Calle As String = String.Empty
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _no_exterior As String = String.Empty
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _no_interior As String = String.Empty
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _colonia As String = String.Empty
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _localidad As String = String.Empty
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _referencia As String = String.Empty
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _municipio As String = String.Empty
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _estado As String = String.Empty
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _pais As String = String.Empty
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _codigo_postal As String = String.Empty

    ''' <summary>
    ''' Getters return the backing field directly. A property reads Nothing only after its setter
    ''' was given Nothing.
    ''' </summary>
    Public Property Calle As String
        Get
            Return _Calle
        End Get
        Set(value As String)
            ' IIf is an ordinary function rather than a short-circuit operator, so both
            ' n.a(-682630256) and value are evaluated on every set, whatever value holds. The
            ' field still receives value exactly as passed: setting "" keeps "", and setting
            ' "Norte" keeps "Norte".
            IIf(value = String.Empty, n.a(-682630256), value)
            ' The field takes the caller's string unchanged, including Nothing, so after any set
            ' it holds that string instead of its String.Empty start value.
            _Calle = value
        End Set
    End Property
    Public Property noExterior As String
        Get
            Return _no_exterior
        End Get
        Set(value As String)
            ' Same pattern as Calle, but with the argument -682629171, which noInterior and
            ' CodigoPostal also pass.
            IIf(value = String.Empty, n.a(-682629171), value)
            _no_exterior = value
        End Set
    End Property
    Public Property noInterior As String
        Get
            Return _no_interior
        End Get
        Set(value As String)
            IIf(value = String.Empty, n.a(-682629171), value)
            _no_interior = value
        End Set
    End Property
    Public Property Colonia As String
        Get
            Return _colonia
        End Get
        Set(value As String)
            ' Colonia, Localidad, Referencia, Municipio and Estado reuse Calle's argument
            ' -682630256, and n.a is still called on each set even though the field gets value
            ' unchanged.
            IIf(value = String.Empty, n.a(-682630256), value)
            _colonia = value
        End Set
    End Property
    Public Property Localidad As String
        Get
            Return _localidad
        End Get
        Set(value As String)
            IIf(value = String.Empty, n.a(-682630256), value)
            _localidad = value
        End Set
    End Property
    Public Property Referencia As String
        Get
            Return _referencia
        End Get
        Set(value As String)
            IIf(value = String.Empty, n.a(-682630256), value)
            _referencia = value
        End Set
    End Property
    Public Property Municipio As String
        Get
            Return _municipio
        End Get
        Set(value As String)
            IIf(value = String.Empty, n.a(-682630256), value)
            _municipio = value
        End Set
    End Property
    Public Property Estado As String
        Get
            Return _estado
        End Get
        Set(value As String)
            ' Like every other property here, Estado accepts blank or repeated text, and the class
            ' never checks one property against another.
            IIf(value = String.Empty, n.a(-682630256), value)
            _estado = value
        End Set
    End Property
    Public Property Pais As String
        Get
            Return _pais
        End Get
        Set(value As String)
            ' Pais is the only setter that passes -682631064; its field, like the others, stores
            ' value as given.
            IIf(value = String.Empty, n.a(-682631064), value)
            _pais = value
        End Set
    End Property
    Public Property CodigoPostal As String
        Get
            Return _codigo_postal
        End Get
        Set(value As String)
            ' CodigoPostal stores any text, digits or not, because the setter makes no format or
            ' length check before the assignment below.
            IIf(value = String.Empty, n.a(-682629171), value)
            _codigo_postal = value
        End Set
    End Property
End Class
