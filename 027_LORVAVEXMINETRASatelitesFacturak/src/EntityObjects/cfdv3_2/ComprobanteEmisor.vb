' Models the issuer element of the cfd/3 namespace: two address child elements, a repeated
' RegimenFiscal element, and the rfc and nombre attributes. It converts to and from XML text and
' files through one XmlSerializer that is built on first use and shared by all instances.
' SaveToFile writes Serialize's output, and LoadFromFile reads a whole file and passes it to
' Deserialize(xml). The constructor fills in both addresses and the list, so nested values can be
' assigned on a new object without creating them first. The Boolean overloads turn thrown
' exceptions into a False result plus a ByRef exception.
Namespace EntityObjects.cfdv3_2

    <System.Serializable(),
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3"),
     System.CodeDom.Compiler.GeneratedCode("System.Xml", "2.0.50727.5420"),
     System.Diagnostics.DebuggerStepThrough()>
    Public Class ComprobanteEmisor

        ''' <summary>
        ''' With no XML attribute on its property, this value is written as a child element named
        ''' after the property, DomicilioFiscal. Its content comes from t_UbicacionFiscal's own
        ''' members.
        ''' </summary>
        Private domicilioFiscalField As t_UbicacionFiscal

        ''' <summary>
        ''' This value is written as a child element named ExpedidoEn. Because the constructor
        ''' always creates it, an element is emitted even when none of its members have been set,
        ''' unless the caller assigns Nothing.
        ''' </summary>
        Private expedidoEnField As t_Ubicacion

        ''' <summary>
        ''' Each entry is written as its own sibling RegimenFiscal element with no wrapping element.
        ''' An empty or Nothing list therefore writes none.
        ''' </summary>
        Private regimenFiscalField As System.Collections.Generic.List(Of ComprobanteEmisorRegimenFiscal)

        Private rfcField As String

        Private nombreField As String

        ''' <summary>
        ''' The setter accepts Nothing. In that case the DomicilioFiscal element is left out of the
        ''' serialized XML.
        ''' </summary>
        Public Property DomicilioFiscal As t_UbicacionFiscal
            Get
                Return Me.domicilioFiscalField
            End Get
            Set(ByVal value As t_UbicacionFiscal)
                Me.domicilioFiscalField = value
            End Set
        End Property

        Public Property ExpedidoEn As t_Ubicacion
            Get
                Return Me.expedidoEnField
            End Get
            Set(ByVal value As t_Ubicacion)
                Me.expedidoEnField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElement("RegimenFiscal")>
        Public Property RegimenFiscal As System.Collections.Generic.List(Of ComprobanteEmisorRegimenFiscal)
            Get
                Return Me.regimenFiscalField
            End Get
            Set(ByVal value As System.Collections.Generic.List(Of ComprobanteEmisorRegimenFiscal))
                Me.regimenFiscalField = value
            End Set
        End Property

        ''' <summary>
        ''' rfc and nombre are attributes of the issuer element. Each is omitted when Nothing and
        ''' written empty when set to an empty string.
        ''' </summary>
        <System.Xml.Serialization.XmlAttribute()>
        Public Property rfc As String
            Get
                Return Me.rfcField
            End Get
            Set(ByVal value As String)
                Me.rfcField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttribute()>
        Public Property nombre As String
            Get
                Return Me.nombreField
            End Get
            Set(ByVal value As String)
                Me.nombreField = value
            End Set
        End Property

#Region "Serialization"

        ''' <summary>
        ''' Serializes current ComprobanteEmisor object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String

            Dim reader As IO.StreamReader = Nothing
            Dim ms As IO.MemoryStream = Nothing
            Dim xml As String = Nothing

            Try

                ' Nested address and regime elements are serialized in the same pass as this
                ' object's attributes, into a memory buffer that is then decoded as text.
                ms = New IO.MemoryStream
                Serializer.Serialize(ms, Me)
                ' The stream is rewound so that ReadToEnd reads the bytes just written rather than
                ' starting at the end and returning an empty string.
                ms.Seek(0, IO.SeekOrigin.Begin)
                reader = New IO.StreamReader(ms)
                xml = reader.ReadToEnd

            Finally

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
        ''' Deserializes workflow markup into an ComprobanteEmisor object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output ComprobanteEmisor object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteEmisor, ByRef exception As Exception) As Boolean
            ' Clearing both outputs first means that a failed call leaves obj as Nothing and never
            ' returns a stale exception.
            exception = Nothing
            obj = Nothing
            Try
                ' Any error from the throwing overload, such as Nothing input, malformed XML or an
                ' unexpected root element, becomes False.
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' This overload is for callers that only need success or failure. The exception detail is
        ''' discarded.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteEmisor) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteEmisor
            Dim stringReader As IO.StringReader = Nothing
            Try
                stringReader = New IO.StringReader(xml)
                ' XmlSerializer rebuilds the nested objects from the child elements. When the
                ' input lacks DomicilioFiscal or ExpedidoEn, the property keeps the instance that
                ' the constructor created rather than becoming Nothing.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), ComprobanteEmisor)
            Finally
                If Not stringReader Is Nothing Then
                    stringReader.Dispose()
                End If

            End Try
        End Function

        ''' <summary>
        ''' Serializes current ComprobanteEmisor object into file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            exception = Nothing
            Try
                ' Exceptions from serialization or from writing the file are caught here and
                ' passed back through the ByRef argument.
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
                ' The string is produced before the file is opened, so a serialization error does
                ' not wipe an existing file.
                Dim xmlString As String = Serialize()
                Dim xmlfile As IO.FileInfo = New IO.FileInfo(fileName)
                ' CreateText creates or truncates the file, and the following WriteLine appends a
                ' line terminator after the markup.
                streamWriter = xmlfile.CreateText
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()

            Finally
                If Not streamWriter Is Nothing Then
                    streamWriter.Dispose()
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Deserializes xml markup from file into an ComprobanteEmisor object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output ComprobanteEmisor object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteEmisor, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                ' Missing files, access errors and invalid markup all surface here as False with
                ' the exception captured.
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteEmisor) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteEmisor
            Dim file As IO.FileStream = Nothing
            Dim sr As IO.StreamReader = Nothing
            Dim xml As String = Nothing
            Try
                ' FileMode.Open throws when the file does not exist, and the stream is opened for
                ' reading only.
                file = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                sr = New IO.StreamReader(file)
                xml = sr.ReadToEnd()
                sr.Close()
                file.Close()
                ' The file is closed before parsing. Loading from disk and loading from a string
                ' then share the same Deserialize(xml) path.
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
                ' The serializer is created once on first access and then reused by every
                ' instance, which avoids regenerating the serialization code for this class on
                ' each call.
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteEmisor))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' All three reference fields start non-Nothing. Code can therefore set members on
        ''' DomicilioFiscal or ExpedidoEn, or add to RegimenFiscal, right after construction. The
        ''' rfc and nombre strings stay Nothing until they are set.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.regimenFiscalField = New System.Collections.Generic.List(Of ComprobanteEmisorRegimenFiscal)()
            Me.expedidoEnField = New t_Ubicacion()
            Me.domicilioFiscalField = New t_UbicacionFiscal()
        End Sub
    End Class
End Namespace
