' Holds one set of interface settings as read/write properties over private fields, plus the
' FieldName constants that give the string key each setting is stored under. Each getter returns
' its backing field and each setter overwrites it with no check, so the ranges and meanings of the
' Integer settings (the Tipo values, AgruparDetalle, EditarDetalle, ImprimirFactura) come only
' from the code that fills and reads them. The first group of fields starts at String.Empty, 0 or
' True. The later String fields, the date and the Detalle list have no initializer and start at
' their type defaults, so the strings and the list read as Nothing until assigned.
Imports MinetraData
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Catalogos.Fiscales

Namespace EntityObjects.Interfaces
Public Class CLS_GalbedexOnQInfo

    ''' <summary>
    ''' Both folder paths start as String.Empty rather than Nothing, so string members such as
    ''' Length work on them before any setter runs; nothing in this class checks that the folders
    ''' exist.
    ''' </summary>
    Private m_DirectorioDeEntrada As String = String.Empty
    Private m_DirectorioDeSalida As String = String.Empty
    ''' <summary>
    ''' IVA and ISH start at 0 and accept any Double, negatives included, because neither the field
    ''' nor the setter limits the value.
    ''' </summary>
    Private m_IVA As Double = 0
    Private m_ISH As Double = 0
    Private m_ClaveProducto As String = String.Empty
    Private m_Descripcion As String = String.Empty
    Private m_Serie As String = String.Empty
    ''' <summary>
    ''' Protected rather than Private, so a derived class can reach the list without the property.
    ''' It has no initializer, so Detalle returns Nothing until a list is assigned, and a caller
    ''' must create the list before adding lines to it.
    ''' </summary>
    Protected m_DETALLE As List(Of CLS_RenvovikOnQDetalleInfo)

    ''' <summary>
    ''' Starts True, while m_FacturaMasDeUnaRazonSocial starts False, the Boolean default; the
    ''' setter stores either value unchanged.
    ''' </summary>
    Private m_PreFactPorUser As Boolean = True
    ''' <summary>
    ''' The four Tipo fields are plain Integers starting at 0; no enum limits them, so any Integer a
    ''' caller passes is kept as given.
    ''' </summary>
    Private m_TipoInterfaz As Integer = 0
    Private m_TipoVariable As Integer = 0
    Private m_TipoCuenta As Integer = 0
    Private m_TipoBusqueda As Integer = 0
    ''' <summary>
    ''' From here down, the String fields have no initializer, so they read as Nothing, not
    ''' String.Empty, until set; test for Nothing before calling string methods on them.
    ''' </summary>
    Private m_RFCPublicoGral As String
    Private m_SeriePublicoGral As String
    Private m_SerieCXC As String
    Private m_SerieBoletos As String
    Private m_SerieConsumos As String
    ''' <summary>
    ''' With no initializer, this holds Date's default value, midnight on 1 January of year 1, until
    ''' a caller sets it.
    ''' </summary>
    Private m_Hora_General_FG As Date
    Private m_Correo_FG As String
    Private m_Servidor_TCA As String
    Private m_Usuario_TCA As String
    Private m_Pass_TCA As String
    Private m_db_TCA As String
    'Facturas Generales Por Centro de Costos y Conceptos de Facturación
    Private m_AgruparDetalle As Integer
    ''' <summary>
    ''' These settings and m_AgruparDetalle are Integers, not Booleans, and start at 0; the setters
    ''' store any Integer unchanged.
    ''' </summary>
    Private m_EditarDetalle As Integer
    Private m_ImprimirFactura As Integer
    'Facturas Más de una Razón Social
    Private m_FacturaMasDeUnaRazonSocial As Boolean

#Region "Propetties"

    Public Property DirectorioDeEntrada() As String
        Get
            DirectorioDeEntrada = Me.m_DirectorioDeEntrada
        End Get
        Set(ByVal Value As String)
            m_DirectorioDeEntrada = Value
        End Set
    End Property

    Public Property DirectorioDeSalida() As String
        Get
            DirectorioDeSalida = Me.m_DirectorioDeSalida
        End Get
        Set(ByVal Value As String)
            m_DirectorioDeSalida = Value
        End Set
    End Property

    Public Property IVA() As Double
        Get
            IVA = Me.m_IVA
        End Get
        Set(ByVal Value As Double)
            m_IVA = Value
        End Set
    End Property

    Public Property ISH() As Double
        Get
            ISH = Me.m_ISH
        End Get
        Set(ByVal Value As Double)
            m_ISH = Value
        End Set
    End Property

    Public Property ClaveProducto() As String
        Get
            ClaveProducto = Me.m_ClaveProducto
        End Get
        Set(ByVal Value As String)
            m_ClaveProducto = Value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Descripcion = Me.m_Descripcion
        End Get
        Set(ByVal Value As String)
            m_Descripcion = Value
        End Set
    End Property

    Public Property Serie() As String
        Get
            Serie = Me.m_Serie
        End Get
        Set(ByVal Value As String)
            m_Serie = Value
        End Set
    End Property

    ''' <summary>
    ''' Getter and setter pass the List reference itself, so lines added or removed through the
    ''' returned list change this instance, and a list assigned here is shared with whoever else
    ''' holds it.
    ''' </summary>
    Public Property Detalle As List(Of CLS_RenvovikOnQDetalleInfo)
        Get
            Return Me.m_DETALLE
        End Get
        Set(value As List(Of CLS_RenvovikOnQDetalleInfo))
            m_DETALLE = value
        End Set
    End Property

    Public Property PreFactPorUser() As Boolean
        Get
            PreFactPorUser = Me.m_PreFactPorUser
        End Get
        Set(ByVal value As Boolean)
            Me.m_PreFactPorUser = value
        End Set
    End Property

    Public Property TipoInterfaz() As Integer
        Get
            TipoInterfaz = Me.m_TipoInterfaz
        End Get
        Set(ByVal value As Integer)
            Me.m_TipoInterfaz = value
        End Set
    End Property

    Public Property TipoVariable() As Integer
        Get
            TipoVariable = Me.m_TipoVariable
        End Get
        Set(ByVal value As Integer)
            Me.m_TipoVariable = value
        End Set
    End Property

    Public Property TipoCuenta() As Integer
        Get
            TipoCuenta = Me.m_TipoCuenta
        End Get
        Set(ByVal value As Integer)
            Me.m_TipoCuenta = value
        End Set
    End Property

    Public Property TipoBusqueda() As Integer
        Get
            TipoBusqueda = Me.m_TipoBusqueda
        End Get
        Set(ByVal value As Integer)
            Me.m_TipoBusqueda = value
        End Set
    End Property

    Public Property RFCPublicoGral() As String
        Get
            RFCPublicoGral = Me.m_RFCPublicoGral
        End Get
        Set(ByVal Value As String)
            m_RFCPublicoGral = Value
        End Set
    End Property

    Public Property SeriePublicoGral() As String
        Get
            SeriePublicoGral = Me.m_SeriePublicoGral
        End Get
        Set(ByVal Value As String)
            m_SeriePublicoGral = Value
        End Set
    End Property

    Public Property SerieCXC() As String
        Get
            SerieCXC = Me.m_SerieCXC
        End Get
        Set(ByVal Value As String)
            m_SerieCXC = Value
        End Set
    End Property

    Public Property SerieBoletos() As String
        Get
            SerieBoletos = Me.m_SerieBoletos
        End Get
        Set(ByVal Value As String)
            m_SerieBoletos = Value
        End Set
    End Property

    Public Property SerieConsumos() As String
        Get
            SerieConsumos = Me.m_SerieConsumos
        End Get
        Set(ByVal Value As String)
            m_SerieConsumos = Value
        End Set
    End Property

    ''' <summary>
    ''' The property and its FieldName key are both HoraGeneraFG, while the backing field is
    ''' m_Hora_General_FG; keep the three in step when renaming.
    ''' </summary>
    Public Property HoraGeneraFG() As Date
        Get
            HoraGeneraFG = Me.m_Hora_General_FG
        End Get
        Set(ByVal value As Date)
            Me.m_Hora_General_FG = value
        End Set
    End Property

    Public Property CorreoFG() As String
        Get
            CorreoFG = Me.m_Correo_FG
        End Get
        Set(ByVal value As String)
            Me.m_Correo_FG = value
        End Set
    End Property

    Public Property ServidorTCA() As String
        Get
            ServidorTCA = Me.m_Servidor_TCA
        End Get
        Set(ByVal value As String)
            Me.m_Servidor_TCA = value
        End Set
    End Property

    Public Property UsuarioTCA() As String
        Get
            UsuarioTCA = Me.m_Usuario_TCA
        End Get
        Set(ByVal value As String)
            Me.m_Usuario_TCA = value
        End Set
    End Property

    Public Property PassTCA() As String
        Get
            PassTCA = Me.m_Pass_TCA
        End Get
        Set(ByVal value As String)
            Me.m_Pass_TCA = value
        End Set
    End Property

    Public Property dbTCA() As String
        Get
            dbTCA = Me.m_db_TCA
        End Get
        Set(ByVal value As String)
            Me.m_db_TCA = value
        End Set
    End Property

    Public Property AgruparDetalle As Integer
        Get
            Return Me.m_AgruparDetalle
        End Get
        Set(value As Integer)
            Me.m_AgruparDetalle = value
        End Set
    End Property

    Public Property EditarDetalle As Integer
        Get
            Return m_EditarDetalle
        End Get
        Set(value As Integer)
            Me.m_EditarDetalle = value
        End Set
    End Property

    Public Property ImprimirFactura As Integer
        Get
            Return m_ImprimirFactura
        End Get
        Set(value As Integer)
            m_ImprimirFactura = value
        End Set
    End Property

    Public Property FacturaMasDeUnaRazonSocial As Boolean
        Get
            Return m_FacturaMasDeUnaRazonSocial
        End Get
        Set(value As Boolean)
            m_FacturaMasDeUnaRazonSocial = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Constant names follow the property names, but some string values differ from them, so change
    ''' a value only together with wherever that key is stored; Detalle has no key here.
    ''' </summary>
    Public Class FieldName
        Public Const DirectorioDeEntrada As String = "DirectorioDeEntrada"
        Public Const DirectorioDeSalida As String = "DirectorioDeSalida"
        ''' <summary>
        ''' IVA and ISH are keyed with a Porcentaje suffix, so, for example, the IVA setting is
        ''' found under IVAPorcentaje and not under IVA.
        ''' </summary>
        Public Const IVA As String = "IVAPorcentaje"
        Public Const ISH As String = "ISHPorcentaje"
        Public Const Serie As String = "Serie"
        Public Const PreFactPorUser As String = "PreFactPorUser"
        Public Const TipoInterfaz As String = "TipoInterfaz"
        ''' <summary>
        ''' The key is the shorter FacturaMasDeUnaRazon, while the constant keeps the full property
        ''' name FacturaMasDeUnaRazonSocial.
        ''' </summary>
        Public Const FacturaMasDeUnaRazonSocial As String = "FacturaMasDeUnaRazon"
        Public Const TipoBusqueda As String = "TipoBusqueda"
        Public Const RFCPublicoGral As String = "RFCPublicoGral"
        Public Const SeriePublicoGral As String = "SeriePublicoGral"
        Public Const SerieCXC As String = "SerieCXC"
        Public Const SerieBoletos As String = "SerieBoletos"
        Public Const SerieConsumos As String = "SerieConsumos"
        Public Const HoraGeneraFG As String = "HoraGeneraFG"
        Public Const CorreoFG As String = "CorreoFG"
        Public Const ServidorTCA As String = "ServidorTCA"
        Public Const UsuarioTCA As String = "UsuarioTCA"
        Public Const PassTCA As String = "PassTCA"
        Public Const dbTCA As String = "dbTCA"
        Public Const AgruparDetalle As String = "AgruparDetalle"
        Public Const EditarDetalle As String = "EditarDetalle"
        Public Const ImprimirFactura As String = "ImprimirFactura"
        Public Const ClaveProducto As String = "ClaveProducto"
        Public Const Descripcion As String = "Descripcion"
        Public Const TipoCuenta As String = "TipoCuenta"
    End Class
End Class
End Namespace
