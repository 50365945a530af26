' Ties a license to one installation's name, folder and module list, and Modules stays Nothing
' until it is assigned.
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Enums

Namespace MinetraUpdaterCore.Entities
Public Class Instance
    Public Property License As String
    Public Property NameInstallation As String
    Public Property FolderPathInstallation As String
    Public Property Modules As List(Of [Module])
End Class
End Namespace
