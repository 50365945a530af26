' Records a product held on disk. Name, Version, OldVersion and the update, download and
' extraction flags serialize as XML attributes, and the license, URL, path and file lists
' serialize as elements. No constructor runs, so the three lists stay Nothing until they are
' assigned or filled by deserialization.
Imports System.Xml.Serialization

Namespace MinetraUpdaterCore.Entities
Public Class ProductInDisk

    <XmlAttribute>
    Public Property Name As String

    <XmlAttribute>
    Public Property Version As String

    <XmlAttribute>
    Public Property OldVersion As String

    <XmlAttribute>
    Public Property HasUpdate As Boolean

    <XmlAttribute>
    Public Property ExecuteCHK As Boolean

    <XmlAttribute>
    Public Property IsDownload As Boolean

    <XmlAttribute>
    Public Property IsExtracted As Boolean

    Public Property License As String
    Public Property DownloadURL As String
    Public Property FilesPath As String

    Public Property Executables As List(Of Executable)
    Public Property Files As List(Of ModuleFile)

    Public Property OldFiles As List(Of ModuleFile)
End Class
End Namespace
