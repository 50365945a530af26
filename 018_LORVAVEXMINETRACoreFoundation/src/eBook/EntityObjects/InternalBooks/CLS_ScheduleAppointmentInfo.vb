' Holds the data for one scheduled appointment or activity, with properties for its people, dates,
' status and reminder settings. The nested FieldName class gives the field name that goes with
' each property, and eStatus gives the activity states. Property initializers fill in defaults
' when an instance is created: the current user, today's date and the New status.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_ScheduleAppointmentInfo
#Region "Variables de Clase"
    ''' <summary>
    ''' Backing field for Id, which is the only property here with an explicitly declared field.
    ''' </summary>
    Protected m_Id As Long

#End Region

#Region "Propiedades de la Clase"

    ''' <summary>
    ''' A property's field name is the constant's value, not the property's name. Most values differ
    ''' from the property names, for example StartMinute pairs with StartMinutes ("MinutosInicio")
    ''' and Resultado with "NoUsado1".
    ''' </summary>
    Public Class FieldName

        Public Const Id As String = "num_doc"
        Public Const CreationDate As String = "fha_alta"
        Public Const ActivityTypeName As String = "TipoActividad"
        Public Const Comment As String = "Comentario"
        Public Const AssignedUser As String = "UsuarioAsignado"
        Public Const Supervisor As String = "Supervisor"
        Public Const Help1 As String = "Ayuda1"
        Public Const HelpId1 As String = "IdHelp1"
        Public Const Help2 As String = "Ayuda2"
        Public Const HelpId2 As String = "IdHelp2"
        Public Const Help3 As String = "Ayuda3"
        Public Const HelpId3 As String = "IdHelp3"
        Public Const SubActivityTypeName As String = "SubTipoAct"
        Public Const HighPriority As String = "AltaPrioridad"
        Public Const ModificationDate As String = "FechaCambio"
        Public Const StartDate As String = "FechaInicio"
        Public Const ReprogDate As String = "FechaReprog"
        Public Const EstimatedDate As String = "FechaEstimada"
        Public Const OriginalDate As String = "FechaOriginal"
        Public Const EndDate As String = "FechaTerminacion"
        Public Const CancelationDate As String = "FechaCancelacion"

        Public Const StartHour As String = "HoraInicio"
        Public Const StartMinutes As String = "MinutosInicio"
        Public Const StatusId As String = "Estatus"

        Public Const ScheduleConfigCode As String = "ScheduleConfigCode"
        Public Const Notify As String = "Notify"
        Public Const Resultado As String = "NoUsado1"
        Public Const Supervisor2 As String = "Supervisor2"
        Public Const AsignadoPor As String = "AsignadoPor"
        Public Const Meta As String = "Meta"
        Public Const Enterado As String = "Enterado"

        Public Const AllDay As String = "AllDay"
        Public Const Location As String = "Location"
        Public Const PercentComplete As String = "PercentComplete"
        Public Const ReminderInfo As String = "ReminderInfo"
        Public Const Type As String = "Type"

    End Class

    ''' <summary>
    ''' The values are set explicitly, so reordering the members does not change their numbers.
    ''' StatusId starts at New because an enum defaults to zero.
    ''' </summary>
    Public Enum eStatus
        [New] = 0
        Programmed = 1
        InCurse = 2
        Finished = 3
        Cancelled = 4
    End Enum


    Public Property Id As Long
        Get
            Return m_Id
        End Get
        Set(ByVal Value As Long)
            m_Id = Value
        End Set
    End Property

    Public Property CreationDate As Date

    Public Property ActivityTypeName As String = String.Empty

    Public Property Comment As String = String.Empty

    ''' <summary>
    ''' Read from the global current user when each instance is created, so AssignedUser and
    ''' Supervisor name whoever was logged in at that moment.
    ''' </summary>
    Public Property AssignedUser As String = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login

    Public Property Supervisor As String = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login

    Public Property Help1 As String = String.Empty

    Public Property HelpId1 As Integer

    Public Property Help2 As String = String.Empty

    Public Property HelpId2 As Integer

    Public Property Help3 As String = String.Empty

    Public Property HelpId3 As Integer

    Public Property SubActivityTypeName As String = String.Empty

    ''' <summary>
    ''' This flag is a string, not a Boolean, and it defaults to "no".
    ''' </summary>
    Public Property HighPriority As String = "no"

    ''' <summary>
    ''' Includes the time of creation, unlike StartDate below.
    ''' </summary>
    Public Property ModificationDate As Date = Now()

    ''' <summary>
    ''' Keeps only the date, so an instance created at 14:35 starts at 00:00 that day. The time of
    ''' day is held separately in StartHour and StartMinute, which both default to 0.
    ''' </summary>
    Public Property StartDate As Date = New DateTime(Now.Year, Now.Month, Now.Day, 0, 0, 0)

    ''' <summary>
    ''' These dates have no initializer, so they hold Date.MinValue until assigned.
    ''' </summary>
    Public Property ReprogDate As Date

    Public Property EstimatedDate As Date

    Public Property OriginalDate As Date

    Public Property EndDate As Date

    Public Property CancelationDate As Date

    Public Property StartHour As Integer

    Public Property StartMinute As Integer

    Public Property StatusId As eStatus

    Public Property ScheduleConfigCode As String

    Public Property Notify As Boolean

    Public Property Resultado As String

    Public Property Supervisor2 As String

    Public Property AsignadoPor As String

    Public Property Meta As String

    Public Property Enterado As String

    Public Property AllDay As Boolean = False

    Public Property Location As String = String.Empty

    Public Property PercentComplete As Integer = 0

    Public Property ReminderInfo As String = String.Empty

    ''' <summary>
    ''' Type is a plain Integer defaulting to 0, with no enum behind it.
    ''' </summary>
    Public Property Type As Integer = 0
#End Region


End Class
End Namespace
