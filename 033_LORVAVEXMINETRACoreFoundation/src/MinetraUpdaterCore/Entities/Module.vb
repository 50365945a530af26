' Describes one updatable module. Its name, version, status and update type serialize as XML
' attributes, while its download and file locations and its executables and files serialize as
' child elements. Notification info is kept in memory only.
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Entities.Notification
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Enums

Namespace MinetraUpdaterCore.Entities
Public Class [Module]

    <XmlAttribute>
    Public Property Name As String

    <XmlAttribute>
    Public Property Version As String

    <XmlAttribute>
    Public Property ProcessStatus As ProcessStatus

    Public Property UrlZip As String
    Public Property FilesPath As String

    Public Property Executables As List(Of Executable)

    Public Property Files As List(Of ModuleFile)

    <XmlAttribute>
    Public Property UpdateType As UpdateType

    <XmlIgnore>
    Public Property UpdateNotificationInfo As UpdateNotificationInfo

    ''' <summary>
    ''' The lists start empty rather than Nothing, so callers and the XML deserializer can add items
    ''' directly.
    ''' </summary>
    Public Sub New()
        Executables = New List(Of Executable)
        Files = New List(Of ModuleFile)
    End Sub

End Class
End Namespace
