''' <summary>
''' Holds one change-capture record with a private backing field per property. The constructor sets
''' eight of the string fields to empty strings, so reading any of them before assignment gives ""
''' rather than Nothing. IdLicencia, Usuario and Mensaje are not set there and stay Nothing until
''' assigned, and Fecha keeps the default Date value. CLS_CapturaCambioV33DAO.SendInfo reads every
''' string property, concatenating them in its own fixed order and quoting only Mensaje, and does
''' not read Fecha.
''' </summary>
Public Class CLS_CapturaCambioV33INFO

    Public Sub New()
        Me.m_RFC = String.Empty
        Me.m_Nombre = String.Empty
        Me.m_NombreContacto = String.Empty
        Me.m_Telefono = String.Empty
        Me.m_Correo = String.Empty
        Me.m_Distribuidor = String.Empty
        Me.m_Licencia = String.Empty
        Me.m_IdProyecto = String.Empty
    End Sub

    Private m_RFC As String
    Public Property RFC As String
        Get
            Return m_RFC
        End Get
        Set(value As String)
            m_RFC = value
        End Set
    End Property

    Private m_Nombre As String
    Public Property Nombre As String
        Get
            Return m_Nombre
        End Get
        Set(value As String)
            m_Nombre = value
        End Set
    End Property

    Private m_NombreContacto As String
    Public Property NombreContacto As String
        Get
            Return m_NombreContacto
        End Get
        Set(value As String)
            m_NombreContacto = value
        End Set
    End Property

    Private m_Telefono As String
    Public Property Telefono As String
        Get
            Return m_Telefono
        End Get
        Set(value As String)
            m_Telefono = value
        End Set
    End Property

    Private m_Correo As String
    Public Property Correo As String
        Get
            Return m_Correo
        End Get
        Set(value As String)
            m_Correo = value
        End Set
    End Property

    Private m_Distribuidor As String
    Public Property Distribuidor As String
        Get
            Return m_Distribuidor
        End Get
        Set(value As String)
            m_Distribuidor = value
        End Set
    End Property

    Private m_IdLicencia As String
    Public Property IdLicencia As String
        Get
            Return m_IdLicencia
        End Get
        Set(value As String)
            m_IdLicencia = value
        End Set
    End Property

    Private m_Licencia As String
    Public Property Licencia As String
        Get
            Return m_Licencia
        End Get
        Set(value As String)
            m_Licencia = value
        End Set
    End Property

    Private m_IdProyecto As String
    Public Property IdProyecto As String
        Get
            Return m_IdProyecto
        End Get
        Set(value As String)
            m_IdProyecto = value
        End Set
    End Property

    Private m_Fecha As Date
    Public Property Fecha As Date
        Get
            Return m_Fecha
        End Get
        Set(value As Date)
            m_Fecha = value
        End Set
    End Property

    Private m_Usuario As String
    Public Property Usuario As String
        Get
            Return m_Usuario
        End Get
        Set(value As String)
            m_Usuario = value
        End Set
    End Property

    Private m_Mensaje As String
    Public Property Mensaje As String
        Get
            Return m_Mensaje
        End Get
        Set(value As String)
            m_Mensaje = value
        End Set
    End Property
End Class
