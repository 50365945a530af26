' Holds the settings of one accounting-system record as plain get/set properties: an Id, Clave,
' Nombre and Descripcion, a set of Integer and String identifiers, and two String flags. No
' property validates or transforms its value, so each getter returns what the last setter stored.
' A new instance reads 0 for its Integer properties and Nothing for its String ones. The nested
' CLS_DataBaseFields class pairs the properties with field-name strings. Code that reads or writes
' by field name should take those constant values rather than the property names, since several
' differ, such as Id against Num_Doc.
Namespace eBOOK.EntityObjects.InternalBooks
Public Class CLS_AccountingSystemInfo
    Private m_Id As Integer

    ''' <summary>
    ''' Clave, Nombre and Descripcion are stored as given, with no trimming or length check, so an
    ''' empty string and Nothing stay distinct.
    ''' </summary>
    Private m_Clave As String
    Private m_Nombre As String
    Private m_Descripcion As String

    Public Property Id() As Integer
        Get
            Return m_Id
        End Get
        Set(ByVal Value As Integer)
            m_Id = Value
        End Set
    End Property

    Public Property Clave() As String
        Get
            Return m_Clave
        End Get
        Set(ByVal value As String)
            m_Clave = value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return m_Nombre
        End Get
        Set(ByVal value As String)
            m_Nombre = value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return m_Descripcion
        End Get
        Set(ByVal Value As String)
            m_Descripcion = Value
        End Set
    End Property

    ''' <summary>
    ''' Auto-implemented, unlike the properties around it, so it has no m_ backing field; it still
    ''' defaults to 0 and has its own entry in CLS_DataBaseFields.
    ''' </summary>
    Public Property IdBalanzaComprobacion As Integer
    Public Property IdBalanzaComprobacionAnual As Integer

    ''' <summary>
    ''' Backing fields for the identifier properties declared below; within this class each is read
    ''' and written only through its own property.
    ''' </summary>
    Private m_IdCatalogoCuentas As Integer
    Private m_IdCatalogoDeptos As Integer
    Private m_IdBookPolizas As Integer
    Private m_IdBookSaldos As Integer
    Private m_IdBookPresupuestos As Integer
    Private m_IdCapturaContable As Integer
    Private m_IdPolizasPorFecha As Integer
    Private m_IdPolizasXFechaResumen As Integer
    Private m_IdAuxMensual As Integer
    Private m_IdAuxAnual As Integer
    ''' <summary>
    ''' Both flags are typed String, not Boolean, so the text that marks them on or off is whatever
    ''' the code filling them puts there, and checks must compare that text.
    ''' </summary>
    Private m_EsEmpresaConsolidadora As String
    Private m_lBloquearEditarPolizas As String
    Public Property IdCatalogoCuentas() As Integer
        Get
            Return m_IdCatalogoCuentas
        End Get
        Set(ByVal Value As Integer)
            m_IdCatalogoCuentas = Value
        End Set
    End Property
    Public Property IdCatalogoDeptos() As Integer
        Get
            Return m_IdCatalogoDeptos
        End Get
        Set(ByVal Value As Integer)
            m_IdCatalogoDeptos = Value
        End Set
    End Property
    Public Property IdBookPolizas() As Integer
        Get
            Return m_IdBookPolizas
        End Get
        Set(ByVal Value As Integer)
            m_IdBookPolizas = Value
        End Set
    End Property
    Public Property IdBookSaldos() As Integer
        Get
            Return m_IdBookSaldos
        End Get
        Set(ByVal Value As Integer)
            m_IdBookSaldos = Value
        End Set
    End Property
    Public Property IdBookPresupuestos() As Integer
        Get
            Return m_IdBookPresupuestos
        End Get
        Set(ByVal Value As Integer)
            m_IdBookPresupuestos = Value
        End Set
    End Property
    Public Property IdCapturaContable() As Integer
        Get
            Return m_IdCapturaContable
        End Get
        Set(ByVal Value As Integer)
            m_IdCapturaContable = Value
        End Set
    End Property
    Public Property IdPolizasPorFecha() As Integer
        Get
            Return m_IdPolizasPorFecha
        End Get
        Set(ByVal Value As Integer)
            m_IdPolizasPorFecha = Value
        End Set
    End Property
    Public Property IdPolizasXFechaResumen() As Integer
        Get
            Return m_IdPolizasXFechaResumen
        End Get
        Set(ByVal Value As Integer)
            m_IdPolizasXFechaResumen = Value
        End Set
    End Property
    Public Property IdAuxMensual() As Integer
        Get
            Return m_IdAuxMensual
        End Get
        Set(ByVal Value As Integer)
            m_IdAuxMensual = Value
        End Set
    End Property
    Public Property IdAuxAnual() As Integer
        Get
            Return m_IdAuxAnual
        End Get
        Set(ByVal Value As Integer)
            m_IdAuxAnual = Value
        End Set
    End Property
    Public Property EsEmpresaConsolidadora() As String
        Get
            Return m_EsEmpresaConsolidadora
        End Get
        Set(ByVal Value As String)
            m_EsEmpresaConsolidadora = Value
        End Set
    End Property
    ''' <summary>
    ''' Its CLS_DataBaseFields entry holds lEditarPolizas, without Bloquear, so a field name built
    ''' from this property's name would not match.
    ''' </summary>
    Public Property lBloquearEditarPolizas() As String
        Get
            Return m_lBloquearEditarPolizas
        End Get
        Set(ByVal Value As String)
            m_lBloquearEditarPolizas = Value
        End Set
    End Property


    ''' <summary>
    ''' Holds only String constants and no instance members. Each constant's value, not its
    ''' identifier, is the field name to use. Most values equal their identifiers, except Id
    ''' (Num_Doc), IdBookRelacionCuentaDepto (BookRelCuentaDepto), IdPolizasXFechaResumenDepto
    ''' (lower-case x) and lBloquearEditarPolizas (lEditarPolizas).
    ''' </summary>
    Public Class CLS_DataBaseFields
        Public Const Id As String = "Num_Doc"
        Public Const Clave As String = "Clave"
        Public Const Nombre As String = "Nombre"
        Public Const Descripcion As String = "Descripcion"
        Public Const IdBalanzaComprobacion As String = "IdBalanzaComprobacion"
        Public Const IdBalanzaComprobacionAnual As String = "IdBalanzaComprobacionAnual"

        Public Const IdCatalogoCuentas As String = "IdCatalogoCuentas"
        Public Const IdCatalogoDeptos As String = "IdCatalogoDeptos"
        Public Const IdBookPolizas As String = "IdBookPolizas"
        Public Const IdBookSaldos As String = "IdBookSaldos"
        Public Const IdBookPresupuestos As String = "IdBookPresupuestos"
        Public Const IdCapturaContable As String = "IdCapturaContable"
        Public Const IdPolizasPorFecha As String = "IdPolizasPorFecha"
        Public Const IdPolizasXFechaResumen As String = "IdPolizasXFechaResumen"
        Public Const IdAuxMensual As String = "IdAuxMensual"
        Public Const IdAuxAnual As String = "IdAuxAnual"
        ''' <summary>
        ''' The paired property is BookRelacionCuentaDepto, without the Id prefix, and it is an
        ''' Integer while the departmental identifiers next to it are Strings.
        ''' </summary>
        Public Const IdBookRelacionCuentaDepto As String = "BookRelCuentaDepto"
        Public Const IdAuxiliarMensualDepto As String = "IdAuxiliarMensualDepto"
        Public Const IdAuxiliarMensualDeptoNivel As String = "IdAuxiliarMensualDeptoNivel"
        Public Const IdAuxiliarAnualDepto As String = "IdAuxiliarAnualDepto"
        Public Const IdAuxiliarAnualDeptoNivel As String = "IdAuxiliarAnualDeptoNivel"
        ''' <summary>
        ''' The value has the x in lower case, unlike the identifier and the property, which matters
        ''' wherever field names are compared case-sensitively.
        ''' </summary>
        Public Const IdPolizasXFechaResumenDepto As String = "IdPolizasxFechaResumenDepto"
        Public Const IdEstadoResultados As String = "IdEstadoResultados"
        Public Const IdEstadoResultadosxDepto As String = "IdEstadoResultadosxDepto"
        Public Const IdBalanceGeneral As String = "IdBalanceGeneral"

        Public Const EsEmpresaConsolidadora As String = "EsEmpresaConsolidadora"
        Public Const lBloquearEditarPolizas As String = "lEditarPolizas"

    End Class

    Public Property BookRelacionCuentaDepto As Integer
    ''' <summary>
    ''' These departmental and report identifiers are String auto-properties, unlike the Integer
    ''' identifiers above, so an unset one reads Nothing rather than 0.
    ''' </summary>
    Public Property IdAuxiliarMensualDepto As String
    Public Property IdAuxiliarMensualDeptoNivel As String
    Public Property IdAuxiliarAnualDepto As String
    Public Property IdAuxiliarAnualDeptoNivel As String
    Public Property IdPolizasXFechaResumenDepto As String
    Public Property IdEstadoResultados() As String
    Public Property IdEstadoResultadosxDepto() As String
    Public Property IdBalanceGeneral() As String



End Class
End Namespace
