' Holds one element's contact data, level, day range, active hours and weekday schedule, plus a
' permissions object reached through a default indexer. Start and end times are stored as DateTime
' values but exposed as separate hour and minute integers, and each setter rebuilds the whole time
' from the new part and the current other part. The weekday flags are kept twice, as Booleans and
' as the Dias string of 0 and 1 characters, Monday first, which the day setters keep in step.
Namespace Classes
Public Class CLS_ELEMENTO

#Region "Variables Miembro de Clase"
    Protected m_NIVEL As Integer
    Protected m_DIAINI As Integer
    Protected m_DIAFIN As Integer
    Protected m_HORAINI As DateTime
    Protected m_HORAFIN As DateTime
    Protected m_EMAIL As String
    Protected m_TELEFONO As String
    Protected m_LUNES As Boolean
    Protected m_MARTES As Boolean
    Protected m_MIERCOLES As Boolean
    Protected m_JUEVES As Boolean
    Protected m_VIERNES As Boolean
    Protected m_SABADO As Boolean
    Protected m_DOMINGO As Boolean
    ''' <summary>
    ''' One character per weekday from Monday to Sunday; it matches the Boolean fields only through
    ''' the property setters, so writing those Protected fields directly leaves it stale.
    ''' </summary>
    Protected m_DIAS As String = "0000000"
    Protected m_existe As Boolean
    Protected m_UseEmail As Integer
    Protected m_CreateDate As DateTime
#End Region

#Region "Propiedades de la clase"
    Public Property UseEmail() As Integer
        Get
            Return m_UseEmail
        End Get
        Set
            m_UseEmail = Value
        End Set
    End Property

    Public Property Correo() As String
        Get
            Return m_EMAIL
        End Get
        Set
            m_EMAIL = Value
        End Set
    End Property

    Public Property Nivel() As Integer
        Get
            Return m_NIVEL
        End Get
        Set
            m_NIVEL = Value
        End Set
    End Property
    Public Property DiaInicio() As Integer
        Get
            Return m_DIAINI
        End Get
        Set
            m_DIAINI = Value
        End Set
    End Property
    Public Property DiaFin() As Integer
        Get
            Return m_DIAFIN
        End Get
        Set
            m_DIAFIN = Value
        End Set
    End Property
    Public Property HoraInicial() As Integer
        Get
            Return m_HORAINI.Hour
        End Get
        Set
            ' Builds a time string from the new hour and the current minute, e.g. hour 9 with
            ' minute 30 gives "09:30:00", which Convert.ToDateTime parses onto today's date; an
            ' hour of 24 or more, or a negative one, fails to parse and throws FormatException.
            Dim Resultado = Format(Value, "00") & ":" & Format(MinutoInicial, "00") & ":00"
            m_HORAINI = Convert.ToDateTime(Resultado)
        End Set
    End Property
    Public Property MinutoInicial() As Integer
        Get
            Return m_HORAINI.Minute
        End Get
        Set(ByVal Value As Integer)
            ' Keeps the current hour, so hour and minute can be set in either order; a minute of
            ' 60 or more gives a string such as "09:75:00" that throws.
            Dim Resultado = Format(HoraInicial, "00") & ":" & Format(Value, "00") & ":00"
            m_HORAINI = Convert.ToDateTime(Resultado)
        End Set
    End Property
    Public Property HoraFinal() As Integer
        Get
            Return m_HORAFIN.Hour
        End Get
        Set
            ' Same rebuilding as the start time; nothing checks that the end time follows the
            ' start time.
            Dim Resultado = Format(Value, "00") & ":" & Format(MinutoFinal, "00") & ":00"
            m_HORAFIN = Convert.ToDateTime(Resultado)
        End Set
    End Property
    Public Property MinutoFinal() As Integer
        Get
            Return m_HORAFIN.Minute
        End Get
        Set(ByVal Value As Integer)
            Dim Resultado = Format(HoraFinal, "00") & ":" & Format(Value, "00") & ":00"
            m_HORAFIN = Convert.ToDateTime(Resultado)
        End Set
    End Property

    Public Property Lunes() As Boolean
        Get
            Return m_LUNES
        End Get
        Set
            ' Each day setter rewrites one position of m_DIAS. m_DIAS starts as seven "0"
            ' characters, so the days may be set in any order and each keeps its position.
            m_DIAS = IIf(Value = True, "1", "0") + Mid(m_DIAS, 2)
            m_LUNES = Value
        End Set
    End Property
    Public Property Martes() As Boolean
        Get
            Return m_MARTES
        End Get
        Set
            ' Keeps position 1 and positions 3 to 7, e.g. "1000000" with Martes set to True
            ' becomes "1100000".
            m_DIAS = Mid(m_DIAS, 1, 1) + IIf(Value = True, "1", "0") + Mid(m_DIAS, 3)
            m_MARTES = Value
        End Set
    End Property
    Public Property Miercoles() As Boolean
        Get
            Return m_MIERCOLES
        End Get
        Set
            m_DIAS = Mid(m_DIAS, 1, 2) + IIf(Value = True, "1", "0") + Mid(m_DIAS, 4)
            m_MIERCOLES = Value
        End Set
    End Property
    Public Property Jueves() As Boolean
        Get
            Return m_JUEVES
        End Get
        Set
            m_DIAS = Mid(m_DIAS, 1, 3) + IIf(Value = True, "1", "0") + Mid(m_DIAS, 5)
            m_JUEVES = Value
        End Set
    End Property
    Public Property Viernes() As Boolean
        Get
            Return m_VIERNES
        End Get
        Set
            m_DIAS = Mid(m_DIAS, 1, 4) + IIf(Value = True, "1", "0") + Mid(m_DIAS, 6)
            m_VIERNES = Value
        End Set
    End Property
    Public Property Sabado() As Boolean
        Get
            Return m_SABADO
        End Get
        Set
            m_DIAS = Mid(m_DIAS, 1, 5) + IIf(Value = True, "1", "0") + Mid(m_DIAS, 7)
            m_SABADO = Value
        End Set
    End Property
    Public Property Domingo() As Boolean
        Get
            Return m_DOMINGO
        End Get
        Set
            m_DIAS = Mid(m_DIAS, 1, 6) + IIf(Value = True, "1", "0")
            m_DOMINGO = Value
        End Set
    End Property

    Public Property Existe() As Boolean
        Get
            Return m_existe
        End Get
        Set
            m_existe = Value
        End Set
    End Property

    ''' <summary>
    ''' m_PERMISOS starts as Nothing, so the indexer below throws until this property is assigned.
    ''' </summary>
    Public Property Permisos() As CLS_PERMISOS
        Get
            Return m_PERMISOS
        End Get
        Set
            m_PERMISOS = Value
        End Set
    End Property

    Public Property CreateDate() As DateTime
        Get
            Return m_CreateDate
        End Get
        Set
            m_CreateDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Passes Index straight to the permissions object's own indexer, so element(3) reads the same
    ''' flag as element.Permisos(3).
    ''' </summary>
    Default Public Property Permiso(ByVal Index As Integer) As Boolean
        Get
            Return m_PERMISOS(Index)
        End Get
        Set
            m_PERMISOS(Index) = Value
        End Set
    End Property

    Public ReadOnly Property Dias() As String
        Get
            Return m_DIAS
        End Get
    End Property
    ''' <summary>
    ''' Typed Object but stored in a String field, so an assigned number such as 555 is kept as
    ''' "555".
    ''' </summary>
    Public Property Telefono() As Object
        Get
            Return m_TELEFONO
        End Get
        Set
            m_TELEFONO = Value
        End Set
    End Property
#End Region

    Protected row As DataRow
    Protected m_PERMISOS As CLS_PERMISOS
End Class
End Namespace
