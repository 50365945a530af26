Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization


Namespace EntityObjects
<Serializable(), XmlType(AnonymousType:=True), System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), XmlRoot([Namespace]:="", IsNullable:=False)>
Partial Public Class CLS_CancelacionConfig_Info


    '''<remarks/>
    Public Property GeneralConfig() As CancelacionConfigGeneralConfig = New CancelacionConfigGeneralConfig()

    '''<remarks/>
    <XmlElement("DailyHours")>
    Public Property DailyHours() As List(Of CancelacionConfigDailyHours) = New List(Of CancelacionConfigDailyHours)()

    '''<remarks/>
    Public Property EmailConfig() As CancelacionConfigEmailConfig = New CancelacionConfigEmailConfig()

    '''<remarks/>
    <XmlElement("ProjectsConfig")>
    Public Property ProjectsConfig() As List(Of CancelacionConfigProjectsConfig) = New List(Of CancelacionConfigProjectsConfig)()

#Region "Serializer"

    ''' <summary>
    ''' The XmlSerializer is persited internally as a performance optimization,
    ''' but it doesn't have to be.  Though if you are serializing multiple
    ''' times during the lifetime of your code, this is a good thing.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' Built on the first call and shared by every instance afterwards.
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(CLS_CancelacionConfig_Info))
            End If

            Return sSerializer
        End Get
    End Property
    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' Serialize this instance of CLS_CancelacionConfig_Info to a string.
    ''' </summary>
    Public Overridable Function Serialize(encoding As System.Text.Encoding) As String
        Dim reader As StreamReader = Nothing
        Dim stream As MemoryStream = Nothing

        Try
            stream = New MemoryStream()

            ' The encoding chosen here is the one written into the XML declaration of the result.
            Dim settings As New XmlWriterSettings()
            settings.Encoding = encoding
            Dim xmlWriter As XmlWriter = XmlWriter.Create(stream, settings)
            Serializer.Serialize(xmlWriter, Me)

            ' Rewind to the first written byte; without this ReadToEnd starts at the end and
            ' returns an empty string.
            stream.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(stream, encoding)
            Return reader.ReadToEnd()
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If

            If stream IsNot Nothing Then
                stream.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Serialize this instance of CLS_CancelacionConfig_Info to a string
    ''' using UTF8 encoding.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserialize an instance of CLS_CancelacionConfig_Info from an XML string,
    ''' returning any exception if encountered.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As CLS_CancelacionConfig_Info, ByRef exception As Exception) As Boolean
        ' Both outputs are reset first, so on failure obj is Nothing and exception holds the
        ' cause.
        exception = Nothing
        obj = Nothing

        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deserialize an instance of CLS_CancelacionConfig_Info from an XML string,
    ''' swallowing any Exception that may be thrown.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As CLS_CancelacionConfig_Info) As Boolean
        ' The exception is discarded; only the Boolean result tells whether obj was filled.
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Deserialize an instance of CLS_CancelacionConfig_Info from an XML string.  If
    ''' the deserialization fails for any reason, it will throw an exception.
    ''' </summary>
    Public Shared Function Deserialize(xml As String) As CLS_CancelacionConfig_Info
        Dim stream As StringReader = Nothing

        Try
            stream = New StringReader(xml)
            ' Throws InvalidOperationException on malformed XML or when the root element is not
            ' named CLS_CancelacionConfig_Info; the Finally still disposes the reader.
            Return DirectCast(Serializer.Deserialize(XmlReader.Create(stream)), CLS_CancelacionConfig_Info)
        Finally
            If stream IsNot Nothing Then
                stream.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Save the serialized form of this instance of CLS_CancelacionConfig_Info to a file,
    ''' returning any exception encountered.  Uses the specified encoding.
    ''' </summary>
    Public Overridable Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Save the serialized form of this instance of CLS_CancelacionConfig_Info to a file,
    ''' returning any exception encountered.  Uses default serialization encoding.
    ''' </summary>
    Public Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Save the serialized form of this instance of CLS_CancelacionConfig_Info to a file.
    ''' Uses default serialization encoding.
    ''' </summary>
    Public Overridable Sub SaveToFile(fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Save the serialized form of this instance of CLS_CancelacionConfig_Info to a file.
    ''' Uses specified encoding.
    ''' </summary>
    Public Overridable Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
        Dim streamWriter As StreamWriter = Nothing

        Try
            ' The file's folder (the temporary folder, or the project's folder in it) is created on
            ' the first save, so StreamWriter does not fail for a missing directory.
            If Directory.Exists(Path.GetDirectoryName(Config.PhysicalPath_TemporalPath & fileName)) = False Then
                Directory.CreateDirectory(Path.GetDirectoryName(Config.PhysicalPath_TemporalPath & fileName))
            End If
            Dim xml As String = Serialize(encoding)
            ' The path is the temporary folder followed directly by fileName, with no separator
            ' added, so the folder setting must end in one. False overwrites any existing file
            ' instead of appending.
            streamWriter = New StreamWriter(Config.PhysicalPath_TemporalPath & fileName, False, encoding)
            streamWriter.WriteLine(xml)
            streamWriter.Close()
        Finally
            If streamWriter IsNot Nothing Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Load an instance of CLS_CancelacionConfig_Info from a file,
    ''' returning any exception encountered.  Deserializes using
    ''' the specified encoding.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As CLS_CancelacionConfig_Info, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing

        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Load an instance of CLS_CancelacionConfig_Info from a file, returning
    ''' any exception encountered.  Deserializes using
    ''' the default encoding.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As CLS_CancelacionConfig_Info, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    ''' <summary>
    ''' Load an instance of CLS_CancelacionConfig_Info from a file.  Deserializes using
    ''' the default encoding.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As CLS_CancelacionConfig_Info) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Load an instance of CLS_CancelacionConfig_Info from a file.  Deserializes using
    ''' the default encoding.  If the deserialization fails for any reason, it will throw
    ''' an exception.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String) As CLS_CancelacionConfig_Info
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Function LoadOrSaveFromFile(fileName As String) As CLS_CancelacionConfig_Info
        ' If the file is missing, this instance is written first and then read back, so the result
        ' always comes from disk. An existing file is never overwritten and its contents win over
        ' this instance.
        If Not File.Exists(Config.PhysicalPath_TemporalPath & fileName) Then
            Me.SaveToFile(fileName)
        End If
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Load an instance of CLS_CancelacionConfig_Info from a file.  Deserializes using
    ''' specified encoding.  If the deserialization fails for any reason, it will 
    ''' throw an exception.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As CLS_CancelacionConfig_Info
        Dim fileStream As FileStream = Nothing
        Dim streamReader As StreamReader = Nothing

        Try
            ' Creating the folder first means a missing settings file fails as
            ' FileNotFoundException from FileMode.Open, not as a missing directory.
            If Directory.Exists(Config.PhysicalPath_TemporalPath) = False Then
                Directory.CreateDirectory(Config.PhysicalPath_TemporalPath)
            End If
            fileStream = New FileStream(Config.PhysicalPath_TemporalPath & fileName, FileMode.Open, FileAccess.Read)
            streamReader = New StreamReader(fileStream, encoding)
            Dim xml As String = streamReader.ReadToEnd()
            streamReader.Close()
            fileStream.Close()

            ' The streams are already closed here; the Finally disposes them again, which closed
            ' streams accept.
            Return Deserialize(xml)
        Finally
            If fileStream IsNot Nothing Then
                fileStream.Dispose()
            End If

            If streamReader IsNot Nothing Then
                streamReader.Dispose()
            End If
        End Try
    End Function

#End Region

End Class


''' <summary>
''' A classification record with Id, Clave and Clasificacion plus its DetailsInfo rows.
''' </summary>
Public Class CLS_ClasificacionUsuario_Info

    Public Property Id() As Integer

    Public Property Clave() As String

    Public Property Clasificacion() As String
    ''' <summary>
    ''' Unlike the list properties of the settings class, this starts as Nothing and must be created
    ''' before rows are added.
    ''' </summary>
    Public Property Usuarios() As List(Of DetailsInfo)

#Region "Constantes"


    ''' <summary>
    ''' Column names each property maps to; Id is read from NUM_DOC, not from a column named Id.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const Clave As String = "Clave"
        Public Const Clasificacion As String = "Clasificacion"
        Public Class Details
            Public Const Id As String = "idDet"
            Public Const Usuario_ As String = "Usuario_"
        End Class
    End Class

    Public Class DetailsInfo

        Public Property Id() As Integer

        Public Property Usuario_() As String
    End Class
#End Region


End Class


End Namespace
