' Describes a product in a response. Name, version, the ExecuteCHK flag and update type serialize
' as XML attributes, and the download URL and lists serialize as elements. The lists are Nothing
' until set.
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Enums

Namespace MinetraUpdaterCore.Entities.Response
Public Class Product

    <XmlAttribute>
    Public Property Name As String

    <XmlAttribute>
    Public Property Version As String

    <XmlAttribute>
    Public Property ExecuteCHK As Boolean

    <XmlAttribute>
    Public Property UpdateType As UpdateType
    Public Property DownloadURL As String
    Public Property Executables As List(Of Executable)
    Public Property Files As List(Of ModuleFile)
End Class
End Namespace
