Imports System.IO
Imports System.Xml.Serialization

Namespace Classes

    ''' <summary>
    ''' Record, in the program folder, of the files each installed satellite brought and their
    ''' versions.
    ''' </summary>
    Public Class CLS_ProductsDLL

        Public Const FileName As String = "ProductsDLL.xml"

        Public Class SateliteInfo
            Public Property NameSatelite As String
            Public Property VersionSatelite As String
            Public Property NameDll As String
            Public Property VersionDll As String
        End Class

        Private Shared ReadOnly Property FullFileName As String
            Get
                Return Path.Combine(Application.StartupPath, FileName)
            End Get
        End Property

        ''' <summary>
        ''' The files recorded; an empty list when there is no record yet.
        ''' </summary>
        Public Shared Function LoadXML() As List(Of SateliteInfo)
            If Not File.Exists(FullFileName) Then Return New List(Of SateliteInfo)
            Using reader As New StreamReader(FullFileName)
                Return CType(New XmlSerializer(GetType(List(Of SateliteInfo))).Deserialize(reader), List(Of SateliteInfo))
            End Using
        End Function

        Public Shared Sub SaveXML(ByVal Files As List(Of SateliteInfo))
            Using writer As New StreamWriter(FullFileName)
                Call New XmlSerializer(GetType(List(Of SateliteInfo))).Serialize(writer, Files)
            End Using
        End Sub

    End Class

End Namespace
