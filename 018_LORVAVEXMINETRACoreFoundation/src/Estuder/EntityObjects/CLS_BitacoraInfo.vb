' Describes one log entry: the user, the time, the kind of entry, a message and a station. The
' nested FieldName class pairs each property with the field name it is stored under, so Message
' goes with "DescBita". Code that reads or writes entries should use these constants rather than
' the property names.
Namespace Estuder.EntityObjects
Public Class CLS_BitacoraInfo

    ''' <summary>
    ''' The constructor sets nothing, so Message and Station start as Nothing and CreationDate as
    ''' Date.MinValue until a caller fills them.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Every member has an explicit value starting at 1, so adding a member never renumbers the
    ''' others, and 0 matches no member.
    ''' </summary>
    Public Enum eType

        Login = 1                       '1
        Logout = 2                      '2
        EnterMenuOption = 3             '3
        ExitMenuOption = 4              '4
        SystemConfiguration = 5         '5
        Process = 6                     '6
        GeneralError = 7                '7
        FirmaDeDocumento = 8            '8
        ClickABoton = 9                 '9
        Execute = 10                    '10
        Backup = 11                     '11
        Satellites = 12                 '12
        Chk_Version = 13                '13
        ' Kinds of entry the newer programs log.
        [BackupCreated] = 14
        [ConfigurarMenú] = 15
        [EjecutarTareas] = 16
        [Error] = 17
        [Errores] = 18
        [FISCAL] = 19
        [Importacion] = 20
        [Information] = 21
        [Insert] = 22
        [LOGA_REC_FB_DIS] = 23
        [Launch] = 24
        [Mensaje] = 25
        [Message] = 26
        [Normal] = 27
        [ProcesoDescargaDeComprobantes] = 28
        [Smart] = 29
        [Solicitud] = 30
        [System] = 31
        [Tutorial] = 32
        [UNLICENCED] = 33
        [User] = 34
        [VerificacionCanceladosSAT] = 35
        [dashboards] = 36
        [eNasalib] = 37
        [Modificar] = 38
    End Enum

    Public Class FieldName
        Public Const Id As String = "Id"
        ''' <summary>
        ''' The constant names follow the properties but their values do not, so UserId maps to
        ''' "UserBita".
        ''' </summary>
        Public Const UserId As String = "UserBita"
        Public Const CreationDate As String = "FhaBita"
        Public Const LogType As String = "TipoBita"
        Public Const Message As String = "DescBita"
        Public Const Station As String = "NetBita"
    End Class

    Public Property Id As Integer
    Public Property UserId As Integer
    Public Property CreationDate As Date
    ''' <summary>
    ''' LogType defaults to 0, which is not an eType member, until it is assigned.
    ''' </summary>
    Public Property LogType As eType
    Public Property Message As String
    Public Property Station As String


End Class
End Namespace
