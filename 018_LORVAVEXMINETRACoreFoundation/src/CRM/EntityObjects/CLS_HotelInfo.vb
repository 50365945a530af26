' Holds one hotel's settings: identifiers, display text, a server name and port, a status
' character, a connection status text and an administrator email. Unlike the company class, every
' setter stores its value unchanged, with no trimming, upper-casing, length limit or exception.
Namespace CRM.EntityObjects
Public Class CLS_HotelInfo

    Private _Id As Long
    Public Property Id As Long
        Get
            Return _Id
        End Get
        Set(value As Long)
            _Id = value
        End Set
    End Property

    ''' <summary>
    ''' String fields start as String.Empty rather than Nothing, but their setters accept Nothing,
    ''' so reads return Nothing after such an assignment.
    ''' </summary>
    Private _Code As String = String.Empty
    Public Property Code As String
        Get
            Return _Code
        End Get
        Set(value As String)
            _Code = value
        End Set
    End Property

    Private _Name As String = String.Empty
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Private _Description As String = String.Empty
    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

    Private _Server As String = String.Empty
    Public Property Server As String
        Get
            Return _Server
        End Get
        Set(value As String)
            _Server = value
        End Set
    End Property

    ''' <summary>
    ''' Reads 0 until assigned and takes any Integer, including values outside a usable port range.
    ''' </summary>
    Private _Port As Integer
    Public Property Port As Integer
        Get
            Return _Port
        End Get
        Set(value As Integer)
            _Port = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as 'F' and accepts any Char.
    ''' </summary>
    Private _StatType As Char = "F"c
    Public Property StatType As Char
        Get
            Return _StatType
        End Get
        Set(value As Char)
            _StatType = value
        End Set
    End Property

    Private _ConnectionStatus As String = String.Empty
    Public Property ConnectionStatus As String
        Get
            Return _ConnectionStatus
        End Get
        Set(value As String)
            _ConnectionStatus = value
        End Set
    End Property

    Private _EmailHotelAdministrator As String = String.Empty
    Public Property EmailHotelAdministrator As String
        Get
            Return _EmailHotelAdministrator
        End Get
        Set(value As String)
            _EmailHotelAdministrator = value
        End Set
    End Property

End Class
End Namespace
