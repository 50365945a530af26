Namespace eBook.EntityObjects.InternalBooks
    ''' <summary>
    ''' Entidad para mapear la tabla de horarios de agenta
    ''' </summary>
    Public Class CLS_ScheduleUserConfigurationInfo

#Region "Properties"
        ''' <summary>
        ''' Hours are kept as strings, are not format-checked here, and are Nothing until loaded.
        ''' They map to columns HINI and HFIN.
        ''' </summary>
        Public Property InitialHour As String

        Public Property FinalHour As String

        ''' <summary>
        ''' Interval defaults to 0 and nothing here rejects that, so code that splits each hour by
        ''' this value must handle zero.
        ''' </summary>
        Public Property Interval As Integer

        ''' <summary>
        ''' AnticipationDays maps to DANT and defaults to 0. No range is enforced here.
        ''' </summary>
        Public Property AnticipationDays As Integer

        ''' <summary>
        ''' Defaults to False when not loaded. Maps to column PVEN.
        ''' </summary>
        Public Property ViewExpiredActivities As Boolean

        ''' <summary>
        ''' Unset colours are Color.Empty, the structure default, not Color.Black. Check IsEmpty
        ''' before treating a colour as chosen.
        ''' </summary>
        Public Property DurationColor As Drawing.Color

        Public Property TextColor As Drawing.Color

        Public Property BackgroundColor As Drawing.Color

        ''' <summary>
        ''' In-process colours read from the P-suffixed columns CDURP, CTEXP and CFONP. The final
        ''' letter of the column name is the only thing that tells the state colour sets apart.
        ''' </summary>
        Public Property DurationInProcessColor As Drawing.Color

        Public Property TextInProcessColor As Drawing.Color

        Public Property BackgroundInProcessColor As Drawing.Color

        Public Property DurationFinishedColor As Drawing.Color

        Public Property TextFinishedColor As Drawing.Color

        Public Property BackgroundFinishedColor As Drawing.Color

        Public Property DurationCancelledColor As Drawing.Color

        Public Property TextCancelledColor As Drawing.Color

        Public Property BackgroundCancelledColor As Drawing.Color

        ''' <summary>
        ''' The Finalizado colours are a separate set from the Finished ones. They are stored in
        ''' CDURF, CTEXF and CFONF rather than CDURT, CTEXT and CFONT, so keep both sets even though
        ''' their column docs read alike.
        ''' </summary>
        Public Property DurationFinalizadoColor As Drawing.Color

        Public Property TextFinalizadoColor As Drawing.Color

        Public Property BackgroundFinalizadoColor As Drawing.Color

        ''' <summary>
        ''' From GroupType on, column names equal the property names, unlike the short codes above.
        ''' The explicit 0 only repeats the Integer default, and this class does not define what
        ''' each value means.
        ''' </summary>
        Public Property GroupType As Integer = 0

        Public Property ActiveViewType As Integer = 0

        Public Property WorkTimeOnly As Boolean

        Public Property SnapToCells As Integer

        Public Property CalendarLocation As Integer

        Public Property AllowShowMultiSchedule As Boolean

        Public Property AllowScheduleChange As Boolean

#End Region

#Region "FieldNames"

        ''' <summary>
        ''' Campos de la tabla de horario de agenda
        ''' </summary>
        Public Class FieldName

            ''' <summary>
            ''' Hora Inicial de la Agenda
            ''' </summary>
            Public Const InitialHour = "HINI"

            ''' <summary>
            ''' Hora Final de la Agenda
            ''' </summary>
            Public Const FinalHour = "HFIN"

            ''' <summary>
            ''' Intervalo de tiempo en el que se dividira cada hora
            ''' </summary>
            Public Const Interval = "INTER"

            ''' <summary>
            ''' Días de Anticipacion a Mostrar las actividades
            ''' </summary>
            Public Const AnticipationDays = "DANT"

            ''' <summary>
            ''' Indica si se deben presentar las actividades vencidas, o no 
            ''' </summary>
            Public Const ViewExpiredActivities = "PVEN"

            ''' <summary>
            ''' Color de la Duracion de Reservacliente
            ''' </summary>
            Public Const DurationColor = "CDUR"

            ''' <summary>
            ''' Color de la texto de Reservacliente
            ''' </summary>
            Public Const TextColor = "CTEX"

            ''' <summary>
            ''' Color de la Fondo de Reservacliente
            ''' </summary>
            Public Const BackgroundColor = "CFON"

            ''' <summary>
            ''' Color de la duracion de Reservacliente en la automatizacion
            ''' </summary>
            Public Const DurationInProcessColor = "CDURP"

            ''' <summary>
            ''' Color del texto de Reservacliente en la automatizacion
            ''' </summary>
            Public Const TextInProcessColor = "CTEXP"

            ''' <summary>
            ''' Color del fondo de Reservacliente en la automatizacion
            ''' </summary>
            Public Const BackgroundInProcessColor = "CFONP"

            ''' <summary>
            ''' Color de la duracion de Reservacliente Finalizada
            ''' </summary>
            Public Const DurationFinishedColor = "CDURT"

            ''' <summary>
            ''' Color del texto de Reservacliente Finalizada
            ''' </summary>
            Public Const TextFinishedColor = "CTEXT"

            ''' <summary>
            ''' Color del fondo de Reservacliente Finalizada
            ''' </summary>
            Public Const BackgroundFinishedColor = "CFONT"

            ''' <summary>
            ''' Color de la duracion de Reservacliente Cancelada
            ''' </summary>
            Public Const DurationCancelledColor = "CDURC"

            ''' <summary>
            ''' Color del texto de Reservacliente Cancelada
            ''' </summary>
            Public Const TextCancelledColor = "CTEXC"

            ''' <summary>
            ''' Color del fondo de Reservacliente Cancelada
            ''' </summary>
            Public Const BackgroundCancelledColor = "CFONC"

            ''' <summary>
            ''' Color de la duracion de Reservacliente Finalizada
            ''' </summary>
            Public Const DurationFinalizadoColor = "CDURF"

            ''' <summary>
            ''' Color del texto de Reservacliente Finalizada
            ''' </summary>
            Public Const TextFinalizadoColor = "CTEXF"

            ''' <summary>
            ''' Color del fondo de Reservacliente Finalizada
            ''' </summary>
            Public Const BackgroundFinalizadoColor = "CFONF" 'Color fondo finalizadas

            ''' <summary>
            ''' GroupType de la Agenda
            ''' </summary>
            Public Const GroupType = "GroupType"

            ''' <summary>
            ''' ActiveViewType de la Agenda
            ''' </summary>
            Public Const ActiveViewType = "ActiveViewType"

            ''' <summary>
            ''' SnapToCells de la Agenda
            ''' </summary>
            Public Const SnapToCells = "SnapToCells"

            ''' <summary>
            ''' WorkTimeOnly de la Agenda
            ''' </summary>
            Public Const WorkTimeOnly = "WorkTimeOnly"

            ''' <summary>
            ''' CalendarLocation de la Agenda
            ''' </summary>
            Public Const CalendarLocation = "CalendarLocation"

            ''' <summary>
            ''' AllowShowMultiSchedule de la Agenda
            ''' </summary>
            Public Const AllowShowMultiSchedule = "AllowShowMultiSchedule"

            ''' <summary>
            ''' AllowScheduleChange de la Agenda
            ''' </summary>
            Public Const AllowScheduleChange = "AllowScheduleChange"


        End Class
#End Region

    End Class
End Namespace
