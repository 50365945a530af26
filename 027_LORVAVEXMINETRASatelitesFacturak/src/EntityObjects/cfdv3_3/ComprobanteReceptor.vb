' Defines the receptor element of a version 3.3 comprobante as an XML-serializable class, plus
' helpers that move it between objects, XML strings and files. Every path goes through one shared
' XmlSerializer held by the Serializer property. Serialize writes the object into an in-memory
' stream and reads it back as text, and Deserialize parses a string. SaveToFile serializes and
' then writes the text, while LoadFromFile reads the whole file and hands the text to Deserialize.
' Overloads that take an Exception by reference wrap the throwing versions and report failure as
' False instead, and overloads without an encoding fall back to UTF-8.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text


Namespace EntityObjects.cfdv3_3

#Region "ComprobanteReceptor"

    ''' <summary>
    ''' The XmlType settings mark this class as an anonymous schema type in the CFD 3 namespace, so
    ''' the root element the serializer writes, and the one it expects when reading, carries that
    ''' namespace; a document in another namespace will not deserialize into this type.
    ''' </summary>
    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
    Public Class ComprobanteReceptor

        Private rfcField As String

        Private nombreField As String

        Private residenciaFiscalField As String

        ''' <summary>
        ''' Presence flag for ResidenciaFiscal; the class never changes it on its own, only through
        ''' ResidenciaFiscalSpecified or when the serializer reads a document.
        ''' </summary>
        Private residenciaFiscalFieldSpecified As Boolean

        Private numRegIdTribField As String

        Private usoCFDIField As String

        ''' <summary>
        ''' Each string property maps to an XML attribute of the same name, and XmlSerializer skips
        ''' an attribute whose value is Nothing, so unset properties simply do not appear in the
        ''' output.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property Rfc() As String
            Get
                Return Me.rfcField
            End Get
            Set(ByVal value As String)
                Me.rfcField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property Nombre() As String
            Get
                Return Me.nombreField
            End Get
            Set(ByVal value As String)
                Me.nombreField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property ResidenciaFiscal() As String
            Get
                Return Me.residenciaFiscalField
            End Get
            Set(ByVal value As String)
                Me.residenciaFiscalField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlSerializer treats a Boolean named after another member plus Specified as that
        ''' member's presence flag. While it is False, ResidenciaFiscal is left out on write even if
        ''' it holds text. On read, the serializer sets it to True when the attribute appears.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ResidenciaFiscalSpecified() As Boolean
            Get
                Return Me.residenciaFiscalFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.residenciaFiscalFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property NumRegIdTrib() As String
            Get
                Return Me.numRegIdTribField
            End Get
            Set(ByVal value As String)
                Me.numRegIdTribField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property UsoCFDI() As String
            Get
                Return Me.usoCFDIField
            End Get
            Set(ByVal value As String)
                Me.usoCFDIField = value
            End Set
        End Property

#Region "Serializing"
        ''' <summary>
        ''' Serializes current ComprobanteReceptor object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize(encoding As Encoding) As String
            Dim memoryStream As MemoryStream = Nothing
            Dim xmlTextReader As StreamReader = Nothing

            Try
                memoryStream = New MemoryStream()

                ' The writer settings carry the encoding so the XML declaration names it, and the
                ' reader below decodes the bytes with that same encoding.
                Dim xs = New System.Xml.XmlWriterSettings()
                xs.Encoding = encoding

                Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xs)
                Serializer.Serialize(xmlWriter, Me)
                ' Rewind to the first byte; without this, ReadToEnd would start where the writer
                ' stopped and return an empty string.
                memoryStream.Seek(0, SeekOrigin.Begin)

                xmlTextReader = New StreamReader(memoryStream, encoding)

                Return xmlTextReader.ReadToEnd()
            Finally
                ' The reader is released before the stream it wraps. Both are checked because
                ' either may still be Nothing if an earlier step threw.
                If xmlTextReader IsNot Nothing Then xmlTextReader.Dispose()
                If memoryStream IsNot Nothing Then memoryStream.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Serializes current ComprobanteReceptor object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            ' Defaults to UTF-8, so the declaration names UTF-8 and the text is decoded the same
            ' way.
            Return Me.Serialize(Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Deserializes workflow markup into an ComprobanteReceptor object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output ComprobanteReceptor object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteReceptor, ByRef exception As Exception) As Boolean
            ' Both outputs are cleared before the attempt. On failure obj stays Nothing and
            ' exception holds the cause; on success exception stays Nothing.
            exception = Nothing
            obj = Nothing
            Try
                obj = ComprobanteReceptor.Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Discards the error detail, so the caller sees only True or False and the resulting obj.
        ''' </summary>
        Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteReceptor) As Boolean
            Dim exception As Exception = Nothing
            Return ComprobanteReceptor.Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(xml As String) As ComprobanteReceptor
            Dim stringReader As StringReader = Nothing
            Try
                stringReader = New StringReader(xml)
                ' Malformed XML, or a root element the serializer does not recognise, raises an
                ' InvalidOperationException that reaches the caller after the StringReader is
                ' disposed.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), ComprobanteReceptor)
            Finally
                If stringReader IsNot Nothing Then
                    stringReader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Serializes current ComprobanteReceptor object into file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(fileName As String, encoding As Encoding, ByRef exception As Exception) As Boolean
            ' Reset first so that a successful save reports Nothing.
            exception = Nothing

            Try
                ' Any exception from serializing, opening the file or writing it is caught below
                ' and returned through exception instead of being thrown.
                SaveToFile(fileName, encoding)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Same as the overload above, with UTF-8 as the encoding.
        ''' </summary>
        Public Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
            Return SaveToFile(fileName, Encoding.UTF8, exception)
        End Function

        Public Overridable Sub SaveToFile(fileName As String)
            SaveToFile(fileName, Encoding.UTF8)
        End Sub

        Public Overridable Sub SaveToFile(fileName As String, encoding As Encoding)
            Dim streamWriter As StreamWriter = Nothing
            Try
                ' The XML is built before the file is opened, so if serialization throws, no file
                ' is created or truncated.
                Dim xmlString As String = Serialize(encoding)
                ' The file is written in the encoding named in the declaration. False overwrites an
                ' existing file, and WriteLine adds a line break after the document.
                streamWriter = New StreamWriter(fileName, False, encoding)
                streamWriter.WriteLine(xmlString)
                ' Close flushes the text to disk. The Dispose in Finally then adds nothing on
                ' success, but still releases the file handle if WriteLine throws.
                streamWriter.Close()

            Finally
                If streamWriter IsNot Nothing Then
                    streamWriter.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Deserializes xml markup from file into an ComprobanteReceptor object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output ComprobanteReceptor object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(fileName As String, encoding As Encoding, ByRef obj As ComprobanteReceptor, ByRef exception As Exception) As Boolean
            ' Both outputs are cleared first, so a failed load leaves obj as Nothing and exception
            ' set to the cause.
            exception = Nothing
            obj = Nothing
            Try
                obj = ComprobanteReceptor.LoadFromFile(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Reads the file as UTF-8 and keeps the error-reporting behaviour of the overload it
        ''' calls.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteReceptor, ByRef exception As Exception) As Boolean
            Return ComprobanteReceptor.LoadFromFile(fileName, Encoding.UTF8, obj, exception)
        End Function

        ''' <summary>
        ''' Drops the exception detail and returns only the success flag.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteReceptor) As Boolean
            Dim exception As Exception = Nothing
            Return ComprobanteReceptor.LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' Throwing form that reads the file as UTF-8.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String) As ComprobanteReceptor
            Return ComprobanteReceptor.LoadFromFile(fileName, Encoding.UTF8)
        End Function

        Public Shared Function LoadFromFile(fileName As String, encoding As Encoding) As ComprobanteReceptor
            Dim file As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                ' FileMode.Open requires the file to exist, so a missing path throws
                ' FileNotFoundException. Access is read-only.
                file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(file, encoding)
                ' The whole file is read into memory and decoded with the given encoding before
                ' any parsing starts.
                Dim xmlString As String = sr.ReadToEnd()
                sr.Close()
                file.Close()

                ' Parsing happens after both handles are closed, so the file is not held open
                ' during deserialization.
                Return ComprobanteReceptor.Deserialize(xmlString)
            Finally
                ' Disposing after Close has no further effect on success, but frees the handles
                ' when an earlier step threw.
                If file IsNot Nothing Then
                    file.Dispose()
                End If

                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try
        End Function
#End Region


        ''' <summary>
        ''' Cached serializer shared by every instance and every helper above; it is Nothing until
        ''' first use.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                ' Built on first access and reused afterwards, because constructing an
                ' XmlSerializer for a type is expensive and would otherwise repeat on every call.
                If ComprobanteReceptor.sSerializer Is Nothing Then
                    ComprobanteReceptor.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteReceptor))
                End If
                Return ComprobanteReceptor.sSerializer
            End Get
        End Property
    End Class

#End Region

End Namespace
