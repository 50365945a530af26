' Loads and saves the DIOT configuration as XML through XmlSerializer. The root element
' CLS_ConfigDIOT_Info holds one configGeneral element, and its three settings are written as
' attributes. Both shared methods rethrow any failure as a plain Exception carrying only the
' original message text.
Imports System.IO
Imports System.Xml.Serialization

Namespace EntityObjects.DIOT
    <XmlRoot("CLS_ConfigDIOT_Info")>
    Public Class CLS_ConfigDIOT_Info
        Public Const FIleName As String = "ConfigurationDIOT<0>.xml"

        <XmlElement("configGeneral")>
        Public Property configGeneral As New General

        Public Shared Function Deserialize(path As String) As CLS_ConfigDIOT_Info
            Try

                Dim serializer = New XmlSerializer(GetType(CLS_ConfigDIOT_Info))

                Using reader As TextReader = New StringReader(File.ReadAllText(path))
                    Return DirectCast(serializer.Deserialize(reader), CLS_ConfigDIOT_Info)
                End Using
            Catch ex As Exception
                Throw New Exception(String.Format("Deserialize: {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' configInfo is typed Object, but the serializer is built for CLS_ConfigDIOT_Info, so an
        ''' object of another type fails and is rethrown. The method returns True or throws; it
        ''' never returns False.
        ''' </summary>
        Public Shared Function Serialize(path As String, configInfo As Object) As Boolean
            Try

                Dim serializer = New XmlSerializer(GetType(CLS_ConfigDIOT_Info))
                ' File.Create overwrites an existing file at path.
                Using stream As Stream = File.Create(path)
                    serializer.Serialize(stream, configInfo)
                End Using
                Return True
            Catch ex As Exception
                Throw New Exception(String.Format("Deserialize: {0}", ex.Message))
            End Try
        End Function

    End Class


    Public Class General
        <XmlAttribute("OriginCFDI")>
        Public Property OriginCFDI As String

        <XmlAttribute("OriginCuentas")>
        Public Property OriginCuentas As String

        <XmlAttribute("useContaNET")>
        Public Property useContaNET As Boolean

    End Class

End Namespace
