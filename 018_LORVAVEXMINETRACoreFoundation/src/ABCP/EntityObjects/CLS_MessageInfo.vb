' Holds one message record as plain properties. The nested FieldName class gives the database
' column name for each value, so code that reads or writes the message table can match properties
' to columns. The nested enums give the values that MessageType and Status take.
Namespace ABCP.EntityObjects
''' <summary>
''' Clase para guardar los mensajes
''' </summary>
Public Class CLS_MessageInfo

    Public Property Id As Integer
    Public Property MessageType As eMessageType
    Public Property Status As eStatus
    Public Property DestinationId As Integer
    Public Property SenderName As String
    Public Property CreationDate As Date
    ''' <summary>
    ''' The creation time is kept as text, apart from CreationDate, to match the separate
    ''' CreationHour column; InitialHour likewise stands apart from InitialDate.
    ''' </summary>
    Public Property CreationHour As String
    Public Property InitialDate As Date
    Public Property FinalDate As Date
    ''' <summary>
    ''' No single column matches Message; the table spreads the message text over the five
    ''' MessageLine columns below.
    ''' </summary>
    Public Property Message As String
    Public Property SenderId As Integer
    ''' <summary>
    ''' Maps to the RequireConfirmation column constant, whose name differs from this property's.
    ''' </summary>
    Public Property NeedReadConfirmation As Boolean
    Public Property Asunto As String
    Public Property Ubicacion As String
    Public Property ScheduleCode As String
    Public Property ActivityId As Integer
    Public Property HTMLField As String
    Public Property IdConfirmationMessage As Integer
    Public Property DestinoMails As String
    Public Property IdHelp1 As Integer
    Public Property IdHelp2 As Integer
    Public Property IdHelp3 As Integer
    Public Property Ayuda1 As String
    Public Property Ayuda2 As String
    Public Property Ayuda3 As String
    Public Property InitialHour As String


    ''' <summary>
    ''' Nombres de campo para la tabla de los mensajes
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "ID"
        ''' <summary>
        ''' Column for the MessageType property; the constant is named Type rather than MessageType.
        ''' </summary>
        Public Const Type As String = "MTIPO__77"
        Public Const Status As String = "MSTATUS77"
        Public Const DestinationId As String = "MCVEDES77"
        Public Const SenderName As String = "MNOMORI77"
        Public Const CreationDate As String = "MFHACAP77"
        Public Const CreationHour As String = "MHRACAP77"
        Public Const InitialDate As String = "MFHAINI77"
        Public Const FinalDate As String = "MFHAFIN77"
        ''' <summary>
        ''' Five columns hold the message text in parts, one per line, against the single Message
        ''' property.
        ''' </summary>
        Public Const MessageLine1 As String = "MLINEA177"
        Public Const MessageLine2 As String = "MLINEA277"
        Public Const MessageLine3 As String = "MLINEA377"
        Public Const MessageLine4 As String = "MLINEA477"
        Public Const MessageLine5 As String = "MLINEA577"
        Public Const SenderId As String = "MSENDER77"
        Public Const RequireConfirmation As String = "MCONFIRM77"
        Public Const Asunto As String = "mAsunto"
        Public Const Ubicacion As String = "mUbicacion"
        Public Const ScheduleCode As String = "ScheduleCode"
        Public Const ActivityId As String = "ActivityId"
        Public Const HTMLField As String = "HTMLField"
        Public Const IdConfirmationMessage As String = "MCIDCONFIRM77"
        Public Const DestinoMails As String = "DestinoMails"
        Public Const IdHelp1 As String = "IdHelp1"
        Public Const IdHelp2 As String = "IdHelp2"
        Public Const IdHelp3 As String = "IdHelp3"
        Public Const Ayuda1 As String = "Ayuda1"
        Public Const Ayuda2 As String = "Ayuda2"
        Public Const Ayuda3 As String = "Ayuda3"
        Public Const InitialHour As String = "MHORAINI"
    End Class

    ''' <summary>
    ''' Message is 0 and Flag is 1, so a new instance's MessageType is Message until it is set.
    ''' </summary>
    Public Enum eMessageType
        Message
        Flag
    End Enum

    ''' <summary>
    ''' Read is 0 and New is 1, so a new instance reports Read until Status is set; New is bracketed
    ''' because it is a keyword.
    ''' </summary>
    Public Enum eStatus
        Read
        [New]
    End Enum

End Class
End Namespace
