' Holds one employee's payroll and employment data as a plain property bag. A nested class of
' string constants names each field, so callers can refer to columns or keys by constant instead
' of literal text. Most text properties start as empty strings, but RazonSocial, RFCEmpresa,
' RegistroPatronal, MetodoDePago, AgrupadorSAT and the CLAVE_ keys start as Nothing, so consumers
' must handle both. The labor-relationship start date is kept internally as text and converted on
' every read and write.
Namespace eBook.EntityObjects.DefaultBooks
Public Class CLS_EmployeeInfo


#Region " Constructor Default "
    ''' <summary>
    ''' The parameterless constructor lets the object be created empty and filled in property by
    ''' property.
    ''' </summary>
    Public Sub New()

    End Sub
#End Region
#Region "Fields Constant ..."
    'No eliminar correspondería copiar las domás.
    Public Class FieldName
        ''' <summary>
        ''' Each constant matches its property's name except Id, which maps to "num_doc", so code
        ''' that pairs fields with properties by name needs this exception.
        ''' </summary>
        Public Const Id = "num_doc"
        Public Const RFC = "RFC"
        Public Const RazonSocial = "RazonSocial"
        Public Const Nombre = "Nombre"
        Public Const RFCEmpresa = "RFCEmpresa"
        Public Const RegistroPatronal = "RegistroPatronal"
        Public Const Curp = "Curp"
        Public Const NumSeguridadSocial = "NumSeguridadSocial"
        Public Const FechaInicioRelLaboral = "FechaInicioRelLaboral"
        Public Const Antiguedad = "Antiguedad"
        Public Const TipoContrato = "TipoContrato"
        Public Const Sindicalizado = "Sindicalizado"
        Public Const TipoJornada = "TipoJornada"
        Public Const TipoRegimen = "TipoRegimen"
        Public Const NumEmpleado = "NumEmpleado"
        Public Const Departamento = "Departamento"
        Public Const Puesto = "Puesto"
        Public Const RiesgoPuesto = "RiesgoPuesto"
        Public Const PeriodicidadPago = "PeriodicidadPago"
        Public Const MetodoDePago = "MetodoDePago"
        Public Const Banco = "Banco"
        Public Const CuentaBancaria = "CuentaBancaria"
        Public Const SalarioBaseCotApor = "SalarioBaseCotApor"
        Public Const SalarioDiarioIntegrado = "SalarioDiarioIntegrado"
        Public Const ClaveEntFed = "ClaveEntFed"
        Public Const AgrupadorSAT = "AgrupadorSAT"
        Public Const EstatusMigracionZalbeno = "EstatusMigracionZalbeno"
        Public Const CLAVE_EMPRESA = "CLAVE_EMPRESA"
        Public Const CLAVE_SUCURSAL = "CLAVE_SUCURSAL"
        Public Const CLAVE_DEPARTAMENTO = "CLAVE_DEPARTAMENTO"
        Public Const CLAVE_PUESTO = "CLAVE_PUESTO"
        Public Const CLAVE_CENTROC = "CLAVE_CENTROC"

    End Class
#End Region

    Public Property Id As Integer
    Public Property RFC As String = String.Empty
    Public Property RazonSocial As String
    Public Property Nombre As String = String.Empty
    Public Property RFCEmpresa As String
    Public Property RegistroPatronal As String
    Public Property Curp As String = String.Empty
    Public Property NumSeguridadSocial As String = String.Empty
    ''' <summary>
    ''' The date is stored as text rather than as a Date, and both CStr and CDate follow the current
    ''' culture's date format.
    ''' </summary>
    Private _fechaInicioRelLaboral As String = String.Empty
    Public Property FechaInicioRelLaboral As Date
        Get
            ' The backing field starts empty, so reading this before any assignment returns the
            ' default date.
            If String.IsNullOrEmpty(_fechaInicioRelLaboral) Then Return Date.MinValue
            ' CDate throws an InvalidCastException if the stored text cannot be read as a date
            ' under the current culture.
            Return CDate(_fechaInicioRelLaboral)
        End Get
        Set(value As Date)
            ' Assigning Date.MinValue still stores a non-empty string, so later reads parse it
            ' instead of taking the empty-string shortcut.
            _fechaInicioRelLaboral = CStr(value)
        End Set
    End Property
    Public Property Antiguedad As String = String.Empty
    Public Property TipoContrato As String = String.Empty
    Public Property Sindicalizado As String = String.Empty
    Public Property TipoJornada As String = String.Empty
    Public Property TipoRegimen As String = String.Empty
    Public Property NumEmpleado As String = String.Empty
    Public Property Departamento As String = String.Empty
    Public Property Puesto As String = String.Empty
    Public Property RiesgoPuesto As String = String.Empty
    Public Property PeriodicidadPago As String = String.Empty
    Public Property MetodoDePago As String
    Public Property Banco As String = String.Empty
    Public Property CuentaBancaria As String = String.Empty
    ''' <summary>
    ''' Both salary amounts default to zero, so an unset amount cannot be told apart from an actual
    ''' zero.
    ''' </summary>
    Public Property SalarioBaseCotApor As Decimal = 0
    Public Property SalarioDiarioIntegrado As Decimal = 0
    Public Property ClaveEntFed As String = String.Empty
    Public Property AgrupadorSAT As String
    Public Property EstatusMigracionZalbeno As Boolean
    ''' <summary>
    ''' The CLAVE_ keys have no initializer and stay Nothing until assigned.
    ''' </summary>
    Public Property CLAVE_EMPRESA As String
    Public Property CLAVE_SUCURSAL As String
    Public Property CLAVE_DEPARTAMENTO As String
    Public Property CLAVE_PUESTO As String
    Public Property CLAVE_CENTROC As String
End Class
End Namespace
