' Maps three parts of an XML document (a line item, an issuer, and the issuer's fiscal address)
' onto classes that XmlSerializer reads and writes. Single values are string XML attributes, and
' the issuer's two address kinds are repeated child elements. Every class has the same helpers:
' Serialize writes the instance to an XML string through a memory stream, the Deserialize
' overloads parse a string back, SaveToFile and LoadFromFile put a file on top of those two, and
' Clone makes a shallow copy. Each class builds its own XmlSerializer on first use and keeps it in
' a shared field. The overloads that return Boolean wrap the throwing ones and report failure as
' False with the exception handed back.
Imports System.IO

Namespace EntityObjects.XMLPelriVia

    ''' <summary>
    ''' Serializable allows runtime serialization of the type. The XmlType with AnonymousType keeps
    ''' it from appearing as a named type in a schema. DebuggerStepThrough makes the debugger step
    ''' over these members instead of into them.
    ''' </summary>
    <System.SerializableAttribute()> _
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420")> _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class ComprobanteConceptosConcepto

        ''' <summary>
        ''' All five values are kept as strings, so quantities and amounts go into the XML exactly
        ''' as assigned, with no numeric parsing, rounding or culture formatting. A property left as
        ''' Nothing produces no attribute at all.
        ''' </summary>
        Private cantidadField As String

        Private unidadField As String

        Private descripcionField As String

        Private valorUnitarioField As String

        Private importeField As String

        ''' <summary>
        ''' XmlAttribute with no name makes the property name the attribute name, so renaming any of
        ''' these properties changes the XML written and the XML accepted on load.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property cantidad() As String
            Get
                Return Me.cantidadField
            End Get
            Set(ByVal value As String)
                Me.cantidadField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property unidad() As String
            Get
                Return Me.unidadField
            End Get
            Set(ByVal value As String)
                Me.unidadField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property descripcion() As String
            Get
                Return Me.descripcionField
            End Get
            Set(ByVal value As String)
                Me.descripcionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property valorUnitario() As String
            Get
                Return Me.valorUnitarioField
            End Get
            Set(ByVal value As String)
                Me.valorUnitarioField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property importe() As String
            Get
                Return Me.importeField
            End Get
            Set(ByVal value As String)
                Me.importeField = value
            End Set
        End Property


#Region "Serialize/Deserialize"

        ''' <summary>
        ''' Serializes current ComprobanteConceptosConcepto object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            ' Both objects are declared before Try so that the Finally block can dispose whatever
            ' was actually created, even if an early step throws.
            Dim s As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing

            Try
                ms = New MemoryStream
                ' The serializer writes this instance's XML into the memory stream and leaves the
                ' stream position at the end of the data.
                Serializer.Serialize(ms, Me)
                ' Rewinding is required: without it, ReadToEnd would start after the last written
                ' byte and return an empty string.
                ms.Seek(0, SeekOrigin.Begin)
                s = New StreamReader(ms)
                Return s.ReadToEnd
            Finally
                ' Disposing the reader also closes the memory stream it wraps, so the second
                ' Dispose acts on an already closed stream, which MemoryStream tolerates.
                If s IsNot Nothing Then
                    s.Dispose()
                End If
                If ms IsNot Nothing Then
                    ms.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Deserializes workflow markup into an ComprobanteConceptosConcepto object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output ComprobanteConceptosConcepto object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptosConcepto, ByRef exception As System.Exception) As Boolean
            ' Outputs are cleared first, so after a failure obj is Nothing and after a success
            ' exception is Nothing, whatever the caller passed in.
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
        ''' For callers that only need success or failure; the exception detail is dropped.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptosConcepto) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' The throwing form used by the other two overloads and by LoadFromFile. It parses the
        ''' whole string and casts the result to this class.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptosConcepto
            Dim stringReader As StringReader = Nothing
            Try
                stringReader = New StringReader(xml)
                ' XmlSerializer reports XML it cannot map, such as badly formed markup or an
                ' unexpected root element, as an InvalidOperationException that propagates out of
                ' this method.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), ComprobanteConceptosConcepto)

            Finally
                If stringReader IsNot Nothing Then
                    stringReader.Dispose()
                End If
            End Try
        End Function
#End Region

#Region "Save/Load"

        ''' <summary>
        ''' Serializes current ComprobanteConceptosConcepto object into file
        ''' </summary>
        ''' <param name="fileName">name of the file to save to</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            ' Clears the exception output, then delegates to the throwing SaveToFile. Any failure,
            ' such as a missing folder or denied access, becomes False with the exception set.
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As StreamWriter = Nothing
            Try
                ' Serializing before the file is opened means a serialization error leaves any
                ' existing file untouched.
                Dim xmlString As String = Serialize()
                Dim xmlFile As FileInfo = New FileInfo(fileName)
                ' CreateText creates the file or overwrites an existing one, writing UTF-8 text.
                streamWriter = xmlFile.CreateText()
                ' WriteLine adds a line break after the XML; trailing whitespace after the root
                ' element does not disturb parsing when the file is loaded back.
                streamWriter.WriteLine(xmlString)
                ' Closing inside Try flushes the text to the file. The Dispose in Finally only
                ' matters when an earlier step threw.
                streamWriter.Close()
            Finally
                If streamWriter IsNot Nothing Then
                    streamWriter.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Deserializes xml markup from file into an ComprobanteConceptosConcepto object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output ComprobanteConceptosConcepto object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptosConcepto, ByRef exception As System.Exception) As Boolean
            ' Same pattern as the string Deserialize: outputs are reset, then a missing file, an
            ' unreadable file or XML that does not map all come back as False with the exception
            ' set.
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

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptosConcepto) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptosConcepto
            Dim file As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                ' FileMode.Open requires the file to exist and throws FileNotFoundException
                ' otherwise. Read-only access is enough for files marked read-only.
                file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(file)
                ' The whole file is read into one string, and both handles are closed before
                ' parsing, so the file is not held open while it is deserialized.
                Dim xmlString As String = sr.ReadToEnd()
                sr.Close()
                file.Close()

                ' Parsing goes through the string Deserialize, so loading from a file and parsing
                ' a string give the same result and raise the same exceptions.
                Return Deserialize(xmlString)
            Finally
                ' These Dispose calls matter only when opening or reading threw. After a normal
                ' read, both objects are already closed.
                If file IsNot Nothing Then
                    file.Dispose()
                End If
                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try
        End Function

#End Region

#Region "Helper Functions"

        ''' <summary>
        ''' MemberwiseClone copies field values. Every field here is a string, and strings cannot be
        ''' changed in place, so the copy shares no state that can be altered through it.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteConceptosConcepto
            Return CType(Me.MemberwiseClone(), ComprobanteConceptosConcepto)
        End Function

#End Region

        ''' <summary>
        ''' Shared by all instances and filled lazily by the Serializer property. Every helper in
        ''' the class goes through this one instance instead of building a serializer per call.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                ' The first access creates a serializer for this exact type, and later accesses
                ' return the cached one.
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteConceptosConcepto))
                End If
                Return sSerializer
            End Get
        End Property
    End Class

    <System.SerializableAttribute()> _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420")> _
    Public Class ComprobanteEmisor

        ''' <summary>
        ''' Both lists are written as repeated child elements with no wrapper element, one element
        ''' per item, in list order.
        ''' </summary>
        Private domicilioFiscalField As List(Of ComprobanteEmisorDomicilioFiscal)

        Private expedidoEnField As List(Of ComprobanteEmisorExpedidoEn)

        Private rfcField As String

        Private nombreField As String

        ''' <summary>
        ''' Both lists start empty so callers can Add addresses without a null check. An empty list
        ''' writes no child elements.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.expedidoEnField = New List(Of ComprobanteEmisorExpedidoEn)()
            Me.domicilioFiscalField = New List(Of ComprobanteEmisorDomicilioFiscal)()
        End Sub

        ''' <summary>
        ''' Each item becomes an unqualified DomicilioFiscal element directly under the issuer's
        ''' element. The setter replaces the whole list instance rather than copying items into it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("DomicilioFiscal", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property DomicilioFiscal() As List(Of ComprobanteEmisorDomicilioFiscal)
            Get
                Return Me.domicilioFiscalField
            End Get
            Set(ByVal value As List(Of ComprobanteEmisorDomicilioFiscal))
                Me.domicilioFiscalField = value
            End Set
        End Property

        ''' <summary>
        ''' Each ComprobanteEmisorExpedidoEn item is written as an unqualified ExpedidoEn element,
        ''' after the DomicilioFiscal elements because of the property order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ExpedidoEn", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property ExpedidoEn() As List(Of ComprobanteEmisorExpedidoEn)
            Get
                Return Me.expedidoEnField
            End Get
            Set(ByVal value As List(Of ComprobanteEmisorExpedidoEn))
                Me.expedidoEnField = value
            End Set
        End Property

        ''' <summary>
        ''' rfc and nombre are plain string attributes on the issuer's element, and no format check
        ''' is applied to them here.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property rfc() As String
            Get
                Return Me.rfcField
            End Get
            Set(ByVal value As String)
                Me.rfcField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property nombre() As String
            Get
                Return Me.nombreField
            End Get
            Set(ByVal value As String)
                Me.nombreField = value
            End Set
        End Property


#Region "Serialize/Deserialize"

        ''' <summary>
        ''' Serializes current ComprobanteEmisor object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Dim s As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing

            Try
                ms = New MemoryStream
                ' The serializer walks both lists, so the string includes every nested
                ' DomicilioFiscal and ExpedidoEn element along with the rfc and nombre attributes.
                Serializer.Serialize(ms, Me)
                ms.Seek(0, SeekOrigin.Begin)
                s = New StreamReader(ms)
                Return s.ReadToEnd
            Finally
                If s IsNot Nothing Then
                    s.Dispose()
                End If
                If ms IsNot Nothing Then
                    ms.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Deserializes workflow markup into an ComprobanteEmisor object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output ComprobanteEmisor object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteEmisor, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                ' Delegates to the throwing overload; on success obj holds a new issuer with
                ' whatever address elements the XML contained.
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteEmisor) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteEmisor
            Dim stringReader As StringReader = Nothing
            Try
                stringReader = New StringReader(xml)
                ' Repeated DomicilioFiscal and ExpedidoEn elements in the input are collected into
                ' the two lists in document order.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), ComprobanteEmisor)

            Finally
                If stringReader IsNot Nothing Then
                    stringReader.Dispose()
                End If
            End Try
        End Function
#End Region

#Region "Save/Load"

        ''' <summary>
        ''' Serializes current ComprobanteEmisor object into file
        ''' </summary>
        ''' <param name="fileName">name of the file to save to</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                ' Any exception from serializing or from creating the file is reported through the
                ' output parameter instead of propagating.
                SaveToFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As StreamWriter = Nothing
            Try
                ' The XML string is complete before the file is touched, so a failure here never
                ' truncates an existing file.
                Dim xmlString As String = Serialize()
                Dim xmlFile As FileInfo = New FileInfo(fileName)
                ' An existing file at this path is overwritten without warning.
                streamWriter = xmlFile.CreateText()
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If streamWriter IsNot Nothing Then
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
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteEmisor, ByRef exception As System.Exception) As Boolean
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

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteEmisor) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteEmisor
            Dim file As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                ' A missing path raises FileNotFoundException, which the Boolean overloads turn
                ' into False.
                file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(file)
                Dim xmlString As String = sr.ReadToEnd()
                sr.Close()
                file.Close()

                ' Hands the text to the string Deserialize, so file and string input are parsed
                ' identically.
                Return Deserialize(xmlString)
            Finally
                If file IsNot Nothing Then
                    file.Dispose()
                End If
                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try
        End Function

#End Region

#Region "Helper Functions"

        ''' <summary>
        ''' The copy shares both list instances with the original. Adding or removing an address on
        ''' the clone changes the original's list too, while assigning rfc or nombre on one leaves
        ''' the other alone.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteEmisor
            Return CType(Me.MemberwiseClone(), ComprobanteEmisor)
        End Function

#End Region

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    ' A serializer built for ComprobanteEmisor also generates the mapping for the
                    ' element types held in its two lists.
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteEmisor))
                End If
                Return sSerializer
            End Get
        End Property
    End Class

    <System.SerializableAttribute()> _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420")> _
    Public Class ComprobanteEmisorDomicilioFiscal

        ''' <summary>
        ''' Address parts are held as strings, so codigoPostal stays text and keeps any leading
        ''' zeros through a save and load.
        ''' </summary>
        Private calleField As String

        Private municipioField As String

        Private estadoField As String

        Private paisField As String

        Private codigoPostalField As String

        ''' <summary>
        ''' Each of the five address properties is written as an attribute named after the property
        ''' on the address element.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property calle() As String
            Get
                Return Me.calleField
            End Get
            Set(ByVal value As String)
                Me.calleField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property municipio() As String
            Get
                Return Me.municipioField
            End Get
            Set(ByVal value As String)
                Me.municipioField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property estado() As String
            Get
                Return Me.estadoField
            End Get
            Set(ByVal value As String)
                Me.estadoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property pais() As String
            Get
                Return Me.paisField
            End Get
            Set(ByVal value As String)
                Me.paisField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property codigoPostal() As String
            Get
                Return Me.codigoPostalField
            End Get
            Set(ByVal value As String)
                Me.codigoPostalField = value
            End Set
        End Property


#Region "Serialize/Deserialize"

        ''' <summary>
        ''' Serializes current ComprobanteEmisorDomicilioFiscal object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Dim s As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing

            Try
                ms = New MemoryStream
                ' When an address is serialized on its own, the output is a standalone document
                ' for this type, not nested under an issuer element.
                Serializer.Serialize(ms, Me)
                ' Without this rewind, the read below would start at the end of the stream and
                ' return nothing.
                ms.Seek(0, SeekOrigin.Begin)
                s = New StreamReader(ms)
                Return s.ReadToEnd
            Finally
                If s IsNot Nothing Then
                    s.Dispose()
                End If
                If ms IsNot Nothing Then
                    ms.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Deserializes workflow markup into an ComprobanteEmisorDomicilioFiscal object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output ComprobanteEmisorDomicilioFiscal object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteEmisorDomicilioFiscal, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                ' The outputs were reset just above, so a failed parse leaves obj as Nothing
                ' rather than a partly filled address.
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteEmisorDomicilioFiscal) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteEmisorDomicilioFiscal
            Dim stringReader As StringReader = Nothing
            Try
                stringReader = New StringReader(xml)
                ' Attributes absent from the input leave the matching properties as Nothing, and
                ' unknown attributes are ignored by default.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), ComprobanteEmisorDomicilioFiscal)

            Finally
                If stringReader IsNot Nothing Then
                    stringReader.Dispose()
                End If
            End Try
        End Function
#End Region

#Region "Save/Load"

        ''' <summary>
        ''' Serializes current ComprobanteEmisorDomicilioFiscal object into file
        ''' </summary>
        ''' <param name="fileName">name of the file to save to</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                ' Delegates to the throwing SaveToFile and converts any failure into False with
                ' the exception kept.
                SaveToFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As StreamWriter = Nothing
            Try
                ' Building the XML first keeps a serialization failure from creating or emptying
                ' the target file.
                Dim xmlString As String = Serialize()
                Dim xmlFile As FileInfo = New FileInfo(fileName)
                ' Creates the file or overwrites it, writing UTF-8 text.
                streamWriter = xmlFile.CreateText()
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If streamWriter IsNot Nothing Then
                    streamWriter.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Deserializes xml markup from file into an ComprobanteEmisorDomicilioFiscal object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output ComprobanteEmisorDomicilioFiscal object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteEmisorDomicilioFiscal, ByRef exception As System.Exception) As Boolean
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

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteEmisorDomicilioFiscal) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteEmisorDomicilioFiscal
            Dim file As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                ' Opening fails with FileNotFoundException when the path does not exist.
                file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(file)
                ' The full content is read at once, and both handles are closed before parsing
                ' starts.
                Dim xmlString As String = sr.ReadToEnd()
                sr.Close()
                file.Close()

                Return Deserialize(xmlString)
            Finally
                If file IsNot Nothing Then
                    file.Dispose()
                End If
                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try
        End Function

#End Region

#Region "Helper Functions"

        ''' <summary>
        ''' Because all fields are strings, this shallow copy is independent of the original for
        ''' every property.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteEmisorDomicilioFiscal
            Return CType(Me.MemberwiseClone(), ComprobanteEmisorDomicilioFiscal)
        End Function

#End Region

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    ' Created once for this type on first use and reused by every Serialize,
                    ' Deserialize, SaveToFile and LoadFromFile call in this class.
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteEmisorDomicilioFiscal))
                End If
                Return sSerializer
            End Get
        End Property
    End Class
End Namespace
