' Holds a list of server connection entries and a list of binding-field entries, and moves them to
' and from XML text or files through one shared XmlSerializer. On save, the Server, UserName,
' Password, DataBaseName and TableName of each non-null ServerConfig entry are encrypted in place
' for the write. On load, the same five fields are decrypted right after deserializing, so callers
' always work with plaintext. The ByRef-exception overloads wrap the throwing ones and report
' failure as False, and the overloads without an encoding use UTF-8.
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text
Imports System.Xml
Imports LORVAVEX.EVRERA.BusinessLayer

Namespace EntityObjects
<System.SerializableAttribute()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
<System.Xml.Serialization.XmlRootAttribute(Namespace:="", IsNullable:=False)> _
Public Class CLS_ExternalTable_Info

    ''' <summary>
    ''' LoadFromFile walks this backing field directly when decrypting, so it reaches the same list
    ''' that the ServerConfig property returns.
    ''' </summary>
    Private serverConfigField As List(Of CLS_ExternalTable_InfoServerConfig)

    Private bindingFieldsField As List(Of CLS_ExternalTable_InfoBindingFields)

    ''' <summary>
    ''' Placing XmlElement on a list writes each item as a repeated ServerConfig element directly
    ''' under the root, with no wrapping element around them.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("ServerConfig")>
    Public Property ServerConfig() As List(Of CLS_ExternalTable_InfoServerConfig)
        Get
            Return Me.serverConfigField
        End Get
        Set(value As List(Of CLS_ExternalTable_InfoServerConfig))
            Me.serverConfigField = value
        End Set
    End Property

    ''' <summary>
    ''' Each binding-field entry is likewise written as its own BindingFields element, and none of
    ''' its values are encrypted.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("BindingFields")>
    Public Property BindingFields() As List(Of CLS_ExternalTable_InfoBindingFields)
        Get
            Return Me.bindingFieldsField
        End Get
        Set(value As List(Of CLS_ExternalTable_InfoBindingFields))
            Me.bindingFieldsField = value
        End Set
    End Property


    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' The serializer is built on first access and reused by every Serialize and Deserialize call,
    ''' because constructing an XmlSerializer for a type is costly.
    ''' </summary>
    Private Shared ReadOnly Property Serializer As XmlSerializer
        Get
            If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(CLS_ExternalTable_Info))
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Writes the XML into a memory stream, declaring the given encoding, then reads the whole
    ''' stream back as a string. Both the stream and the reader are disposed in Finally, even when
    ''' serialization throws.
    ''' </summary>
    Public Overridable Function Serialize(encoding As Encoding) As String
        Dim lReader As StreamReader = Nothing
        Dim lStream As MemoryStream = Nothing
        Try
            lStream = New MemoryStream()
            Dim lWriterSettings = New XmlWriterSettings()
            lWriterSettings.Encoding = encoding
            Dim lWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(lStream, lWriterSettings)

            Serializer.Serialize(lWriter, Me)
            ' Without rewinding first, the reader would start at the end of the written data and
            ' return an empty string.
            lStream.Seek(0, SeekOrigin.Begin)

            lReader = New StreamReader(lStream)
            Return lReader.ReadToEnd()
        Finally
            If lReader IsNot Nothing Then lReader.Dispose()
            If lStream IsNot Nothing Then lStream.Dispose()
        End Try
    End Function

    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' This overload never throws. Any failure leaves obj as Nothing, hands back the exception and
    ''' returns False. For example, malformed XML gives False, obj Nothing and exception set to the
    ''' parser's error.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As CLS_ExternalTable_Info, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = CLS_ExternalTable_Info.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Works like the overload above but discards the exception, leaving only the True or False
    ''' result.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As CLS_ExternalTable_Info) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' This throwing form is what the wrappers call. It decrypts nothing, so ServerConfig values
    ''' come back exactly as they appear in the text.
    ''' </summary>
    Public Shared Function Deserialize(xml As String) As CLS_ExternalTable_Info
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), CLS_ExternalTable_Info)
        Finally
            If stringReader IsNot Nothing Then stringReader.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Reports failure through the ByRef exception and a False result instead of throwing; True
    ''' means the file was written.
    ''' </summary>
    Public Overridable Function SaveToFile(fileName As String, encoding As Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Sub SaveToFile(fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' The connection fields are encrypted in place, the XML is written, then they are decrypted
    ''' back so the instance stays usable, also when serializing or writing throws in between.
    ''' </summary>
    Public Overridable Sub SaveToFile(fileName As String, encoding As Encoding)
        Dim streamWriter As StreamWriter = Nothing
        Try
            ' Null entries are skipped here and again when decrypting back, so both passes touch
            ' the same set of entries.
            If ServerConfig IsNot Nothing Then
                For Each Reg In ServerConfig
                    If Reg IsNot Nothing Then
                        With Reg
                            Reg.Server = CLS_Encryption.Encrypt(Reg.Server)
                            Reg.UserName = CLS_Encryption.Encrypt(Reg.UserName)
                            Reg.Password = CLS_Encryption.Encrypt(Reg.Password)
                            Reg.DataBaseName = CLS_Encryption.Encrypt(Reg.DataBaseName)
                            Reg.TableName = CLS_Encryption.Encrypt(Reg.TableName)
                        End With
                    End If
                Next
            End If

            Try
                Dim xmlString As String = Serialize(encoding)
                ' An existing file is overwritten, in the encoding that Serialize declares.
                streamWriter = New StreamWriter(fileName, False, encoding)
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If ServerConfig IsNot Nothing Then
                    For Each Reg In ServerConfig
                        If Reg IsNot Nothing Then
                            With Reg
                                Reg.Server = CLS_Encryption.Decrypt(Reg.Server)
                                Reg.UserName = CLS_Encryption.Decrypt(Reg.UserName)
                                Reg.Password = CLS_Encryption.Decrypt(Reg.Password)
                                Reg.DataBaseName = CLS_Encryption.Decrypt(Reg.DataBaseName)
                                Reg.TableName = CLS_Encryption.Decrypt(Reg.TableName)
                            End With
                        End If
                    Next
                End If
            End Try
        Finally
            ' Disposing after the explicit Close does no harm, and it also releases the file when
            ' WriteLine throws before Close runs.
            If streamWriter IsNot Nothing Then streamWriter.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the throwing LoadFromFile: on any error obj stays Nothing, the exception is returned
    ''' and the result is False.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding, ByRef obj As CLS_ExternalTable_Info, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = CLS_ExternalTable_Info.LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As CLS_ExternalTable_Info, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As CLS_ExternalTable_Info) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As CLS_ExternalTable_Info
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' When the file is missing, this instance is written to it first; in both cases the result is
    ''' a fresh object read from the file, not Me. Example: with no file, the ServerConfig values
    ''' are stored encrypted, restored to plaintext in Me, then loaded into a new plaintext
    ''' instance. With an existing file, the contents of Me are ignored.
    ''' </summary>
    Public Function LoadOrSaveFromFile(fileName As String) As CLS_ExternalTable_Info
        If System.IO.File.Exists(fileName) = False Then
            Call SaveToFile(fileName)
        End If
        Return LoadFromFile(fileName)
    End Function

    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding) As CLS_ExternalTable_Info
        Dim fileStream As FileStream = Nothing
        Dim streamReader As StreamReader = Nothing
        Try
            ' FileMode.Open throws when the file does not exist, so callers of the throwing
            ' overloads receive that exception.
            fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            streamReader = New StreamReader(fileStream, encoding)
            Dim xmlString As String = streamReader.ReadToEnd()
            streamReader.Close()
            fileStream.Close()
            Dim obj As CLS_ExternalTable_Info = Deserialize(xmlString)

            ' Decrypting right after deserializing means the returned object holds plaintext
            ' values, undoing the encryption that SaveToFile applies before writing.
            If obj IsNot Nothing Then
                If obj.ServerConfig IsNot Nothing Then
                    For Each Reg In obj.serverConfigField
                        If Reg IsNot Nothing Then
                            With Reg
                                Reg.Server = CLS_Encryption.Decrypt(Reg.Server)
                                Reg.UserName = CLS_Encryption.Decrypt(Reg.UserName)
                                Reg.Password = CLS_Encryption.Decrypt(Reg.Password)
                                Reg.DataBaseName = CLS_Encryption.Decrypt(Reg.DataBaseName)
                                Reg.TableName = CLS_Encryption.Decrypt(Reg.TableName)
                            End With
                        End If
                    Next
                End If
            End If
            Return obj
        Finally
            ' The Finally block releases both the stream and the reader on every path, including a
            ' Deserialize or Decrypt failure after the explicit Close calls.
            If fileStream IsNot Nothing Then fileStream.Dispose()
            If streamReader IsNot Nothing Then streamReader.Dispose()
        End Try
    End Function
End Class
End Namespace
