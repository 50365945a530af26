' Wraps the addenda element so it can move between objects, XML strings and files. Each child
' element is kept as a raw XmlElement in Any, so no addenda schema is enforced. All paths share
' one cached XmlSerializer. Serialize writes into a MemoryStream and reads it back as text,
' SaveToFile serializes to a string and then writes it, and LoadFromFile reads the whole file into
' a string that Deserialize parses. Plain overloads throw on failure, while the Boolean overloads
' catch every exception and return False.
#Region "Imports"

Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

#End Region

Namespace EntityObjects.cfdv3_3

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),
     System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteAddenda

        ''' <summary>
        ''' Starting with an empty list means Any is not Nothing on a new instance, though the
        ''' setter can still replace it with Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.anyField = New List(Of System.Xml.XmlElement)()
        End Sub

        Private anyField As System.Collections.Generic.List(Of System.Xml.XmlElement)

        ''' <summary>
        ''' XmlAnyElement collects every child element of the addenda as an untyped XmlElement,
        ''' whatever its name or namespace.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)>
        Public Property Any() As List(Of System.Xml.XmlElement)
            Get
                Return Me.anyField
            End Get
            Set(ByVal value As List(Of System.Xml.XmlElement))
                Me.anyField = value
            End Set
        End Property

#Region "Serialize/Deserialize"

        ''' <summary>
        ''' Serializes current ComprobanteAddenda object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String

            Dim streamReader As StreamReader = Nothing
            Dim memoryStream As MemoryStream = Nothing
            Try
                ' Output goes to memory and is read back as text rather than written to a file.
                memoryStream = New MemoryStream()
                Dim xs As New XmlWriterSettings()
                ' The encoding goes into the XML declaration and is used for the bytes. The
                ' StreamReader below decodes those bytes, detecting a byte order mark and
                ' otherwise assuming UTF-8.
                xs.Encoding = encoding

                Dim xmlWriter As XmlWriter = XmlWriter.Create(memoryStream, xs)
                Serializer.Serialize(xmlWriter, Me)
                ' Serializing leaves the position at the end of the stream; without rewinding,
                ' ReadToEnd would return an empty string.
                memoryStream.Seek(0, SeekOrigin.Begin)
                streamReader = New StreamReader(memoryStream)
                Return streamReader.ReadToEnd()
            Finally
                ' Disposing the reader also disposes the MemoryStream, so the second Dispose below
                ' is harmless.
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If
                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose()
                End If
            End Try

        End Function

        Public Overridable Function Serialize() As String
            Return Me.Serialize(System.Text.UTF8Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Deserializes an XML value into a ComprobanteAddenda object
        ''' </summary>
        ''' <param name="xml">string XML value</param>
        ''' <param name="obj">Output ComprobanteAddenda object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if succeded; otherwise false</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteAddenda, ByRef exception As System.Exception) As Boolean

            ' Both outputs are cleared first, so a caller sees Nothing for obj whenever False is
            ' returned.
            exception = Nothing
            obj = Nothing

            ' Any exception from parsing, such as malformed XML or an unexpected root element, is
            ' captured instead of thrown.
            Try
                obj = ComprobanteAddenda.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteAddenda) As Boolean

            ' The failure details are discarded; only the Boolean tells the caller whether obj was
            ' set.
            Dim exception As System.Exception = Nothing
            Return ComprobanteAddenda.Deserialize(xml, obj, exception)

        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteAddenda

            Dim stringReader As StringReader = Nothing
            Try
                stringReader = New StringReader(xml)
                ' Throws on Nothing input, on malformed XML or on a root element the serializer
                ' does not expect; the Boolean overloads turn these into False.
                Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)), ComprobanteAddenda)
            Finally
                If (Not (stringReader) Is Nothing) Then
                    stringReader.Dispose()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Serializes current ComprobanteAddenda object into file
        ''' </summary>
        ''' <param name="fileName">Name of the file where to save the serialized object</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise false</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean

            exception = Nothing

            Try
                ' Any error from serializing or from writing the file is returned through
                ' exception instead of thrown.
                SaveToFile(fileName, encoding)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            Return SaveToFile(fileName, System.Text.UTF8Encoding.UTF8, exception)
        End Function

        ''' <summary>
        ''' Serializes current ComprobanteAddenda object into file
        ''' </summary>
        ''' <param name="fileName">Name of the file where to save the serialized object</param>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            ' Chains to the encoding overload with UTF-8, so every SaveToFile path ends in the
            ' overload below.
            SaveToFile(fileName, System.Text.UTF8Encoding.UTF8)
        End Sub

        Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)

            Dim streamWriter As StreamWriter = Nothing
            Try
                ' The encoding argument reaches only this string and its XML declaration.
                Dim xmlString As String = Serialize(encoding)
                ' The file is overwritten because append is False. Its bytes are always UTF-8 with
                ' a byte order mark, whatever encoding was passed, and WriteLine adds a trailing
                ' line break.
                streamWriter = New StreamWriter(fileName, False, UTF8Encoding.UTF8)
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                ' Dispose after Close does nothing further, but it still releases the writer if
                ' WriteLine throws first.
                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose()
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Deserializes workflow markup into an ComprobanteAddenda object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="encoding">Encoding of the file</param>
        ''' <param name="obj">Output ComprobanteAddenda object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As ComprobanteAddenda, ByRef exception As System.Exception) As Boolean

            exception = Nothing
            obj = Nothing

            Try
                ' A missing file, unreadable content and a failed parse are all caught alike, and
                ' the method returns False with the cause.
                obj = LoadFromFile(fileName, encoding)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteAddenda, ByRef exception As System.Exception) As Boolean
            ' Fills in UTF-8 and keeps the form that returns the exception.
            Return LoadFromFile(fileName, System.Text.UTF8Encoding.UTF8, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteAddenda) As Boolean
            Dim exception As System.Exception = Nothing
            Return ComprobanteAddenda.LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' LoadFromFile(fileName) and all the Boolean forms end in LoadFromFile(fileName,
        ''' encoding), which is the only overload that touches the file.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteAddenda
            Return LoadFromFile(fileName, System.Text.UTF8Encoding.UTF8)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As ComprobanteAddenda

            Dim file As FileStream = Nothing
            Dim streamReader As StreamReader = Nothing
            Try
                ' FileMode.Open throws if the file does not exist, and FileAccess.Read leaves the
                ' file unchanged.
                file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                ' The given encoding applies unless the file starts with a byte order mark, which
                ' StreamReader detects by default.
                streamReader = New StreamReader(file, encoding)
                Dim xmlString = streamReader.ReadToEnd()
                ' The file is closed before parsing, so the handle is released while Deserialize
                ' runs; the disposals in Finally repeat harmlessly.
                streamReader.Close()
                file.Close()

                Return ComprobanteAddenda.Deserialize(xmlString)
            Finally
                If (Not (file) Is Nothing) Then
                    file.Dispose()
                End If
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If
            End Try

        End Function

        Private Shared sSerializer As XmlSerializer

        ''' <summary>
        ''' The XmlSerializer is built on first use and then reused by every serialize and
        ''' deserialize call, rather than being constructed per call.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteAddenda))
                End If
                Return sSerializer
            End Get
        End Property

#End Region

    End Class

End Namespace
