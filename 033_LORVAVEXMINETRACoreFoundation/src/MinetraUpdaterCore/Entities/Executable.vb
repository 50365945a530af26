' Names one executable and its type, and both values serialize as XML attributes on the element.
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Enums

Namespace MinetraUpdaterCore.Entities
Public Class Executable

    <XmlAttribute>
    Public Property Name As String

    <XmlAttribute>
    Public Property ExecutableType As ExecutableType
End Class
End Namespace
