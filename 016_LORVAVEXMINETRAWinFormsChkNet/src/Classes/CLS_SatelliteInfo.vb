' Holds three strings, a satellite name, a version and a URL, in a plain container whose
' properties read and write backing fields directly.
Namespace Classes
Public Class CLS_SatelliteInfo
    ''' <summary>
    ''' All three fields stay Nothing until set, and no setter checks for empty or null values.
    ''' </summary>
    Private _Satellite As String
    Private _Version As String
    Private _URL As String

    Public Property Satellite() As String
        Get
            Return _Satellite
        End Get
        Set(ByVal value As String)
            _Satellite = value
        End Set
    End Property
    Public Property Version() As String
        Get
            Return _Version
        End Get
        Set(ByVal value As String)
            _Version = value
        End Set
    End Property
    Public Property URL() As String
        Get
            Return _URL
        End Get
        Set(ByVal value As String)
            _URL = value
        End Set
    End Property
End Class
End Namespace
