Namespace MinetraUpdaterCore.Enums
    ''' <summary>
    ''' States and kinds the updater entities carry. No code reads a particular member, so each enum
    ''' holds only the value an unset property has; catalogue attributes naming other values are
    ''' not known to this code.
    ''' </summary>
    Public Enum ExecutableType
        None = 0
    End Enum

    Public Enum ProcessStatus
        None = 0
    End Enum

    Public Enum UpdateType
        None = 0
    End Enum

    Public Enum NotificationStatus
        None = 0
    End Enum

    Public Enum ServiceStatus
        None = 0
    End Enum
End Namespace
