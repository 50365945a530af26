' Carries a notification about one module's update for a license, holding its message, status and
' module path.
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Enums

Namespace MinetraUpdaterCore.Entities.Notification
Public Class UpdateNotificationInfo

    Public Sub New()
        ModulePath = String.Empty
    End Sub

    Public Property License As String
    Public Property ModuleName As String
    Public Property Message As String
    Public Property NotificationStatus As NotificationStatus
    ''' <summary>
    ''' InMemory is not serialized, so it reads False after deserialization.
    ''' </summary>
    <XmlIgnore>
    Public Property InMemory As Boolean
    Public Property ModulePath As String
End Class
End Namespace
