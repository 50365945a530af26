''' <summary>
''' Holds one customer's data as a mutable record: identifiers, tax id, names, a fiscal address
''' object, contact details and invoicing settings. Every property reads and writes its private
''' field directly, except Rfc, whose getter passes the stored text through
''' MOD_Funciones.ParseRfcString on every read. The constructor sets most string fields to empty,
''' creates an empty address object and sets the copy count to 1. Observaciones, Pais and UsoCFDI
''' are left unset, so they stay Nothing until assigned. The nested FieldName class supplies a
''' string key for each value, and several keys differ from the property names.
''' </summary>
Public Class CLS_ClienteInfo
    Private _id As Integer
    Private _clave As String
    Private _rfc As String
    Private _nombrecomercial As String
    Private _razonsocial As String
    Private _domicilio As CLS_DomicilioInfo
    Private _telefono As String
    Private _fax As String
    Private _email As String
    Private _web As String
    Private _observaciones As String
    Private _claveproveedor As String
    Private _controlinterno As String
    Private _copiasfactura As Integer
    Private _cvectacontable As String

    Public Sub New()
        _id = 0
        _clave = String.Empty
        _rfc = String.Empty
        _nombrecomercial = String.Empty
        _razonsocial = String.Empty
        ' A new address object is created so DomicilioFical is not Nothing on a new instance,
        ' though its setter still accepts Nothing later.
        _domicilio = New CLS_DomicilioInfo
        _telefono = String.Empty
        _fax = String.Empty
        _email = String.Empty
        _web = String.Empty
        _claveproveedor = String.Empty
        _controlinterno = String.Empty
        ' Defaults to one copy; the CopiasFactura setter does no range check, so zero or negative
        ' values are kept as given.
        _copiasfactura = 1
        _cvectacontable = String.Empty
        ' These two go through their property setters, which just store into the fields declared
        ' at the end of the class; the result matches setting those fields directly.
        NumRegIdTrib = String.Empty
        ResidenciaFiscal = String.Empty
    End Sub

    Public Property Id() As Integer
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property

    Public Property ClaveCliente() As String
        Get
            Return _clave
        End Get
        Set(ByVal value As String)
            _clave = value
        End Set
    End Property
    Public Property Rfc() As String
        Get
            ' The stored value stays exactly as the caller set it, and ParseRfcString is applied
            ' anew on each read, so this property never returns the raw text.
            Return MOD_Funciones.ParseRfcString(_rfc)
        End Get
        Set(ByVal value As String)
            _rfc = value
        End Set
    End Property
    Public Property NombreComercial() As String
        Get
            Return _nombrecomercial
        End Get
        Set(ByVal value As String)
            _nombrecomercial = value
        End Set
    End Property
    Public Property RazonSocial() As String
        Get
            Return _razonsocial
        End Get
        Set(ByVal value As String)
            _razonsocial = value
        End Set
    End Property
    Public Property DomicilioFical() As CLS_DomicilioInfo
        Get
            ' Returns the held object itself, so changes made through the returned reference alter
            ' this customer's address.
            Return _domicilio
        End Get
        Set(ByVal value As CLS_DomicilioInfo)
            _domicilio = value
        End Set
    End Property

    Public Property Telefono() As String
        Get
            Return _telefono
        End Get
        Set(ByVal value As String)
            _telefono = value
        End Set
    End Property

    Public Property Fax() As String
        Get
            Return _fax
        End Get
        Set(ByVal value As String)
            _fax = value
        End Set
    End Property

    Public Property Email() As String
        Get
            Return _email
        End Get
        Set(ByVal value As String)
            _email = value
        End Set
    End Property

    Public Property Web() As String
        Get
            Return _web
        End Get
        Set(ByVal value As String)
            _web = value
        End Set
    End Property

    Public Property Observaciones() As String
        Get
            Return _observaciones
        End Get
        Set(ByVal value As String)
            _observaciones = value
        End Set
    End Property

    Public Property ControlInterno() As String
        Get
            Return _controlinterno
        End Get
        Set(ByVal value As String)
            _controlinterno = value
        End Set
    End Property

    Public Property CopiasFactura() As Integer
        Get
            Return _copiasfactura
        End Get
        Set(ByVal value As Integer)
            _copiasfactura = value
        End Set
    End Property

    Public Property ClaveProveedor() As String
        Get
            Return _claveproveedor
        End Get
        Set(ByVal value As String)
            _claveproveedor = value
        End Set
    End Property

    Public Property CveCtaContable() As String
        Get
            Return _cvectacontable
        End Get
        Set(ByVal value As String)
            _cvectacontable = value
        End Set
    End Property

    Public Property Pais() As String
        Get
            Return _pais
        End Get
        Set(ByVal value As String)
            _pais = value
        End Set
    End Property

    Public Property UsoCFDI() As String
        Get
            Return _usocfdi
        End Get
        Set(ByVal value As String)
            _usocfdi = value
        End Set
    End Property

    Public Property NumRegIdTrib() As String
        Get
            Return _NumRegIdTrib
        End Get
        Set(ByVal value As String)
            _NumRegIdTrib = value
        End Set
    End Property

    Public Property ResidenciaFiscal() As String
        Get
            Return _ResidenciaFiscal
        End Get
        Set(ByVal value As String)
            _ResidenciaFiscal = value
        End Set
    End Property

    ''' <summary>
    ''' Backing fields for the last four properties, declared after them; Visual Basic allows class
    ''' members in any order.
    ''' </summary>
    Private _pais As String
    Private _usocfdi As String
    Private _NumRegIdTrib As String
    Private _ResidenciaFiscal As String
    ''' <summary>
    ''' Key names for each value; several differ from the property name, e.g. Id is num_doc,
    ''' ControlInterno is RefCliente and CopiasFactura is NumCopias.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "num_doc"
        ''' <summary>
        ''' Clave and ClaveCliente are separate keys, while the class has a single ClaveCliente
        ''' property backed by _clave.
        ''' </summary>
        Public Const Clave As String = "Clave"
        Public Const Rfc As String = "RFC"
        Public Const NombreComercial As String = "nombrecomercial"
        Public Const RazonSocial As String = "razonsocial"
        ''' <summary>
        ''' Address parts have their own keys here, although this class holds the address only as
        ''' one DomicilioFical object.
        ''' </summary>
        Public Const Calle As String = "CALLE"
        Public Const NoExterior As String = "NOEXTERIOR"
        Public Const NoInterior As String = "NOINTERIOR"
        Public Const Referencia As String = "REFERENCIA"
        Public Const Colonia As String = "COLONIA"
        Public Const Localidad As String = "LOCALIDAD"
        Public Const Municipio As String = "MUNICIPIO"
        Public Const Estado As String = "ESTADO"
        Public Const Pais As String = "PAIS"
        Public Const UsoCFDI As String = "UsoCFDI"
        Public Const CodigoPostal As String = "CODIGOPOSTAL"
        Public Const Telefono As String = "TELEFONO"
        Public Const Fax As String = "fax"
        Public Const Email As String = "email"
        Public Const Web As String = "web"
        Public Const Observaciones As String = "Observaciones"
        Public Const ClaveCliente As String = "ClaveCliente"
        Public Const ClaveProveedor As String = "ClaveProveedor"
        Public Const ControlInterno As String = "RefCliente"
        Public Const CopiasFactura As String = "NumCopias"
        Public Const CveCtaContable As String = "CveCtaContable"
        Public Const NumRegIdTrib As String = "NumRegIdTrib"
        Public Const ResidenciaFiscal As String = "ResidenciaFiscal"
    End Class
End Class
