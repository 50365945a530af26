Namespace EntityObjects.cfdv3_2

    <System.Serializable(),
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3"),
     System.CodeDom.Compiler.GeneratedCode("System.Xml", "2.0.50727.5420"),
     System.Diagnostics.DebuggerStepThrough()>
    Public Class ComprobanteConceptoCuentaPredial

        Private numeroField As String

        ''' <summary>
        ''' numero is written as an attribute of this element rather than as a child element. When
        ''' it is Nothing, XmlSerializer leaves the attribute out entirely, so a round trip gives
        ''' back Nothing, not an empty string.
        ''' </summary>
        <System.Xml.Serialization.XmlAttribute()>
        Public Property numero As String
            Get
                Return Me.numeroField
            End Get
            Set(ByVal value As String)
                Me.numeroField = value
            End Set
        End Property

#Region "Serialization"

        ''' <summary>
        ''' Serializes current ComprobanteConceptoCuentaPredial object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String

            Dim reader As IO.StreamReader = Nothing
            Dim ms As IO.MemoryStream = Nothing
            Dim xml As String = Nothing

            Try

                ' The serializer writes bytes into an in-memory stream, and those bytes are then
                ' read back as text. No file is touched, and the returned string includes the XML
                ' declaration that XmlSerializer emits.
                ms = New IO.MemoryStream
                Serializer.Serialize(ms, Me)
                ' Writing leaves the stream position at the end. Without this rewind, ReadToEnd
                ' would start there and return an empty string.
                ms.Seek(0, IO.SeekOrigin.Begin)
                reader = New IO.StreamReader(ms)
                xml = reader.ReadToEnd

            Finally

                ' Both objects are disposed in the Finally block, so the memory buffer is released
                ' even when Serialize throws; in that case the exception propagates and nothing is
                ' returned.
                If Not reader Is Nothing Then
                    reader.Dispose()
                End If

                If Not ms Is Nothing Then
                    ms.Dispose()
                End If

            End Try

            Return xml

        End Function

        ''' <summary>
        ''' Deserializes workflow markup into an ComprobanteConceptoCuentaPredial object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output ComprobanteConceptoCuentaPredial object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As Exception) As Boolean
            ' Both outputs are reset first, so a failed call never leaves a value from an earlier
            ' call in obj or exception.
            exception = Nothing
            obj = Nothing
            Try
                ' Any failure lands in the Catch: Nothing input, malformed markup, or a root
                ' element that does not match this type. The caller then gets False with obj still
                ' Nothing.
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' This is a convenience overload that discards the exception. Only the Boolean tells the
        ''' caller that the call failed.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoCuentaPredial) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoCuentaPredial
            Dim stringReader As IO.StringReader = Nothing
            Try
                ' StringReader throws ArgumentNullException for Nothing input. This overload does
                ' not catch it, so it reaches the caller directly.
                stringReader = New IO.StringReader(xml)
                ' XmlSerializer reports parse errors and unexpected root elements as
                ' InvalidOperationException, with the underlying XML error as its inner exception.
                ' The cast succeeds because the serializer was built for this exact type.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), ComprobanteConceptoCuentaPredial)
            Finally
                If Not stringReader Is Nothing Then
                    stringReader.Dispose()
                End If

            End Try
        End Function

        ''' <summary>
        ''' Serializes current ComprobanteConceptoCuentaPredial object into file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            exception = Nothing
            Try
                ' The throwing overload does the work. Any exception it raises, from serialization
                ' or from file I/O, becomes a False result here.
                SaveToFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)

            Dim streamWriter As IO.StreamWriter = Nothing
            Try
                ' The object is serialized before the file is opened. A serialization failure
                ' therefore leaves an existing file at fileName untouched.
                Dim xmlString As String = Serialize()
                Dim xmlfile As IO.FileInfo = New IO.FileInfo(fileName)
                ' CreateText creates the file, or truncates it if it already exists. Parent
                ' directories are not created, so a missing folder makes this line throw.
                streamWriter = xmlfile.CreateText
                ' WriteLine adds a line terminator after the markup, so the saved file ends with a
                ' newline that Serialize's string does not have.
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()

            Finally
                If Not streamWriter Is Nothing Then
                    streamWriter.Dispose()
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Deserializes xml markup from file into an ComprobanteConceptoCuentaPredial object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output ComprobanteConceptoCuentaPredial object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoCuentaPredial) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoCuentaPredial
            Dim file As IO.FileStream = Nothing
            Dim sr As IO.StreamReader = Nothing
            Dim xml As String = Nothing
            Try
                ' FileMode.Open requires the file to exist. A missing path throws
                ' FileNotFoundException, which the Boolean overloads turn into False.
                file = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                sr = New IO.StreamReader(file)
                xml = sr.ReadToEnd()
                sr.Close()
                file.Close()
                ' The handles are closed before parsing, and the text goes through the same
                ' Deserialize(xml) path that string input uses.
                Return Deserialize(xml)

            Finally
                If Not file Is Nothing Then
                    file.Dispose()
                End If

                If Not sr Is Nothing Then
                    sr.Dispose()
                End If

            End Try
        End Function

#End Region


        Private Shared sSerializer As Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer As Xml.Serialization.XmlSerializer
            Get
                ' Building an XmlSerializer generates serialization code for the type, which is
                ' costly. The instance is therefore created on first use and kept in a Shared
                ' field that every instance of this class reuses.
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteConceptoCuentaPredial))
                End If
                Return sSerializer
            End Get
        End Property

    End Class
End Namespace
