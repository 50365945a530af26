' Process-wide shared fields with no locking. CheckUpdateProductsFile reads RootDownloadPath when
' constructed, so it must be set first.
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Enums

Namespace MinetraUpdaterCore.Classes
Public Class GlobalProperties
    Public Shared ServiceStatus As ServiceStatus
    Public Shared Licenses As New List(Of String)
    Public Shared ServiceModule As [Module]
    Public Shared LogsPathRoot As String
    Public Shared RootDownloadPath As String
    Public Shared ServiceName As String
End Class
End Namespace
