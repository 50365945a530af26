' Defines three classes that map elements of one XML namespace to objects:
' ComprobanteEmisorRegimenFiscal holds a Regimen attribute, ComprobanteImpuestos holds Retencion
' and Traslado lists plus two optional totals, and ComprobanteImpuestosRetencion holds an impuesto
' and an importe attribute. Each class carries the same helpers. Serialize turns the object into
' an XML string, and Deserialize turns a string back into an object. SaveToFile writes the
' Serialize output to a file, and LoadFromFile reads a file's text and passes it to Deserialize.
' Each Boolean overload wraps a throwing overload and reports failure through ByRef arguments. The
' only state shared across calls is each class's cached XmlSerializer.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Namespace EntityObjects.cfdv3_2

    ''' <summary>
    ''' The XmlType settings make the serializer treat this class as an anonymous type in the
    ''' Comprobante namespace, so its attributes are read and written in that namespace.
    ''' DebuggerStepThrough makes the debugger step over its members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"), _
     System.Serializable(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
    Public Class ComprobanteEmisorRegimenFiscal

        ''' <summary>
        ''' Backing value for Regimen. While it is Nothing, the serializer writes no Regimen
        ''' attribute at all.
        ''' </summary>
        Private regimenField As String

        ''' <summary>
        ''' Written as an XML attribute rather than a child element. An empty string still produces
        ''' Regimen="", while Nothing omits the attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
       Public Property Regimen() As String
            Get
                Return Me.regimenField
            End Get
            Set(ByVal value As String)
                Me.regimenField = value
            End Set
        End Property

#Region "Serializar/Deserializar"
        ''' <summary>
        ''' Holds one serializer for the whole class, shared by every instance and by the Shared
        ''' Deserialize methods. Building an XmlSerializer is costly, so it is built once and
        ''' reused.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                ' The serializer is created on the first read of this property, and every later
                ' call returns the cached one.
                If sSerializer Is Nothing Then

                    sSerializer = New XmlSerializer(GetType(ComprobanteEmisorRegimenFiscal))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current ComprobanteEmisorRegimenFiscal object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            ' Both locals are declared outside the Try so that Finally can see them. Either one
            ' stays Nothing if a step fails before it is assigned.
            Dim memStream As MemoryStream = Nothing
            Dim xmlReader As StreamReader = Nothing
            Try
                memStream = New MemoryStream()
                Serializer.Serialize(memStream, Me)

                ' Serialize leaves the stream position at the end. Without rewinding to 0,
                ' ReadToEnd would read nothing and return an empty string.
                memStream.Seek(0, SeekOrigin.Begin)
                xmlReader = New StreamReader(memStream)

                Serialize = xmlReader.ReadToEnd
            Finally
                ' Disposing the StreamReader also closes the MemoryStream it wraps. The second
                ' check matters only when Serialize threw before the reader existed, and a
                ' MemoryStream tolerates being disposed twice.
                If (Not xmlReader Is Nothing) Then
                    xmlReader.Dispose()
                End If

                If (Not memStream Is Nothing) Then
                    memStream.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' obj and exception are reset first, so on any failure the caller gets False, obj =
        ''' Nothing and the cause in exception. For example, xml = Nothing makes StringReader throw,
        ''' and that exception is caught here instead of reaching the caller.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteEmisorRegimenFiscal, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Deserialize = True
            Catch ex As Exception
                exception = ex
                Deserialize = False
            End Try
        End Function

        ''' <summary>
        ''' Same result as the three-argument overload, but the exception is discarded, so callers
        ''' see only True or False.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteEmisorRegimenFiscal) As Boolean
            Dim ex As Exception = Nothing
            Deserialize = Deserialize(xml, obj, ex)
        End Function

        ''' <summary>
        ''' Unlike the overloads above, this one throws. If the root element does not match what the
        ''' serializer expects for this class, Serializer.Deserialize raises
        ''' InvalidOperationException before the CType cast is reached.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteEmisorRegimenFiscal
            Dim stringReader As StringReader = Nothing
            Try
                stringReader = New StringReader(xml)
                Deserialize = CType(ComprobanteEmisorRegimenFiscal.Serializer.Deserialize(XmlReader.Create(stringReader)), ComprobanteEmisorRegimenFiscal)
            Finally
                If (Not stringReader Is Nothing) Then
                    stringReader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Serializes current ComprobanteEmisorRegimenFiscal object into file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            ' exception is cleared up front so a caller can test it for Nothing after a True
            ' result without seeing a stale value.
            exception = Nothing
            Try
                SaveToFile(fileName)
                SaveToFile = True
            Catch ex As Exception
                exception = ex
                SaveToFile = False
            End Try
        End Function

        ''' <summary>
        ''' Serialize runs before the file is opened, so a serialization failure leaves any existing
        ''' file untouched. CreateText then creates the file or truncates an existing one and writes
        ''' UTF-8 text. Because Serialize is Overridable and called virtually, a subclass that
        ''' overrides it changes what is saved here.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As StreamWriter = Nothing
            Try
                Dim xmlString As String = Serialize()
                Dim info As FileInfo = New FileInfo(fileName)
                streamWriter = info.CreateText
                ' WriteLine appends a line break after the XML. Deserialize tolerates this
                ' trailing whitespace, so a saved file loads back unchanged.
                streamWriter.WriteLine(xmlString)
                ' Close flushes the text to disk on the normal path. The Dispose in Finally covers
                ' the exception path, and it has no further effect after Close.
                streamWriter.Close()
            Finally
                If (Not streamWriter Is Nothing) Then
                    streamWriter.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' A missing file, a locked file or bad XML each end here as False with the exception
        ''' captured. obj stays Nothing in every failure case.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteEmisorRegimenFiscal, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                LoadFromFile = True
            Catch ex As Exception
                exception = ex
                LoadFromFile = False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteEmisorRegimenFiscal) As Boolean
            Dim ex As Exception = Nothing
            LoadFromFile = LoadFromFile(fileName, obj, ex)
        End Function

        ''' <summary>
        ''' FileMode.Open requires the file to exist, so a missing path raises
        ''' FileNotFoundException. The throwing form surfaces that to the caller, while the Boolean
        ''' overloads catch it.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteEmisorRegimenFiscal
            Dim fileStream As FileStream = Nothing
            Dim xmlFileStream As StreamReader = Nothing
            Try
                fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                xmlFileStream = New StreamReader(fileStream)
                ' The whole file is read into memory and both streams are closed before parsing,
                ' so the file handle is released while deserialization runs. Parsing then goes
                ' through the same string path as Deserialize(String).
                Dim data As String = xmlFileStream.ReadToEnd()
                xmlFileStream.Close()
                fileStream.Close()
                LoadFromFile = ComprobanteEmisorRegimenFiscal.Deserialize(data)
            Finally
                ' These Dispose calls matter only when an exception skipped the Close calls above.
                ' Disposing an already-closed stream has no effect.
                If (Not fileStream Is Nothing) Then
                    fileStream.Dispose()
                End If
                If (Not xmlFileStream Is Nothing) Then
                    xmlFileStream.Dispose()
                End If
            End Try
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Groups two repeating child collections with two optional numeric attributes. Each total
    ''' reaches the XML only when its Specified companion is True.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"), _
     System.Serializable(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
    Public Class ComprobanteImpuestos

        ''' <summary>
        ''' Never Nothing on a freshly constructed instance, because the constructor creates both
        ''' lists. The Retenciones setter can still replace it with Nothing.
        ''' </summary>
        Private retencionesField As List(Of ComprobanteImpuestosRetencion)

        Private trasladosField As List(Of ComprobanteImpuestosTraslado)

        Private totalImpuestosRetenidosField As Decimal

        ''' <summary>
        ''' Defaults to False, so the retained total stays out of the XML until a caller sets the
        ''' matching Specified property.
        ''' </summary>
        Private totalImpuestosRetenidosFieldSpecified As Boolean

        Private totalImpuestosTrasladadosField As Decimal

        Private totalImpuestosTrasladadosFieldSpecified As Boolean

        ''' <summary>
        ''' XmlSerializer builds instances through this parameterless constructor. When reading, it
        ''' adds parsed items to the lists returned by the getters, which is why both lists are
        ''' created here.
        ''' </summary>
        Public Sub New()
            trasladosField = New List(Of ComprobanteImpuestosTraslado)()
            retencionesField = New List(Of ComprobanteImpuestosRetencion)()
        End Sub

        ''' <summary>
        ''' Serialized as a Retenciones wrapper holding one Retencion element per item. An empty
        ''' list yields an empty wrapper element, a Nothing list yields no wrapper, and IsNullable
        ''' False keeps Nothing items from being written as nil elements.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Retencion", IsNullable:=False)> _
        Public Property Retenciones() As List(Of ComprobanteImpuestosRetencion)
            Get
                Return Me.retencionesField
            End Get
            Set(ByVal value As List(Of ComprobanteImpuestosRetencion))
                Me.retencionesField = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the same wrapper pattern as Retenciones: the list becomes a Traslados element with
        ''' one Traslado child per entry.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Traslado", IsNullable:=False)> _
        Public Property Traslados() As List(Of ComprobanteImpuestosTraslado)
            Get
                Return Me.trasladosField
            End Get
            Set(ByVal value As List(Of ComprobanteImpuestosTraslado))
                Me.trasladosField = value
            End Set
        End Property

        ''' <summary>
        ''' This value reaches the XML only while totalImpuestosRetenidosSpecified is True. For
        ''' example, 0 with Specified False writes no attribute, while 0 with Specified True writes
        ''' totalImpuestosRetenidos="0".
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property totalImpuestosRetenidos() As Decimal
            Get
                Return Me.totalImpuestosRetenidosField
            End Get
            Set(ByVal value As Decimal)
                Me.totalImpuestosRetenidosField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore hides this flag from the XML, and the serializer pairs it by name with
        ''' totalImpuestosRetenidos. On reading, the serializer sets it to True whenever that
        ''' attribute is present.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property totalImpuestosRetenidosSpecified() As Boolean
            Get
                Return Me.totalImpuestosRetenidosFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.totalImpuestosRetenidosFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal attributes are written in culture-independent form. For example, 1234.5 becomes
        ''' totalImpuestosTrasladados="1234.5" with a period whatever the machine's locale, but only
        ''' while the matching Specified flag is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property totalImpuestosTrasladados() As Decimal
            Get
                Return Me.totalImpuestosTrasladadosField
            End Get
            Set(ByVal value As Decimal)
                Me.totalImpuestosTrasladadosField = value
            End Set
        End Property

        ''' <summary>
        ''' Follows the same name-based pairing rule as totalImpuestosRetenidosSpecified, applied
        ''' here to totalImpuestosTrasladados.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property totalImpuestosTrasladadosSpecified() As Boolean
            Get
                Return Me.totalImpuestosTrasladadosFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.totalImpuestosTrasladadosFieldSpecified = value
            End Set
        End Property

#Region "Serializar/Deserializar"
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If sSerializer Is Nothing Then

                    ' A serializer built for this type also maps the member types reached through
                    ' its properties, so the nested Retencion and Traslado entries are handled by
                    ' this one instance.
                    sSerializer = New XmlSerializer(GetType(ComprobanteImpuestos))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current ComprobanteImpuestos object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Dim memStream As MemoryStream = Nothing
            Dim xmlReader As StreamReader = Nothing
            Try
                memStream = New MemoryStream()
                ' The Retenciones and Traslados lists and the flagged totals are all written into
                ' the in-memory stream in this single call.
                Serializer.Serialize(memStream, Me)

                memStream.Seek(0, SeekOrigin.Begin)
                xmlReader = New StreamReader(memStream)

                Serialize = xmlReader.ReadToEnd
            Finally
                If (Not xmlReader Is Nothing) Then
                    xmlReader.Dispose()
                End If

                If (Not memStream Is Nothing) Then
                    memStream.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Each overload works on a whole ComprobanteImpuestos document. Its root is checked
        ''' against this class, so a document whose root is a single Retencion fails here and
        ''' returns False.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestos, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Deserialize = True
            Catch ex As Exception
                exception = ex
                Deserialize = False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestos) As Boolean
            Dim ex As Exception = Nothing
            Deserialize = Deserialize(xml, obj, ex)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestos
            Dim stringReader As StringReader = Nothing
            Try
                stringReader = New StringReader(xml)
                ' The lists in the returned object come from the constructor and are filled by the
                ' serializer. An empty Retenciones wrapper in the XML therefore yields an empty
                ' list, not Nothing.
                Deserialize = CType(ComprobanteImpuestos.Serializer.Deserialize(XmlReader.Create(stringReader)), ComprobanteImpuestos)
            Finally
                If (Not stringReader Is Nothing) Then
                    stringReader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Serializes current ComprobanteImpuestos object into file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                SaveToFile = True
            Catch ex As Exception
                exception = ex
                SaveToFile = False
            End Try
        End Function

        ''' <summary>
        ''' The saved file holds exactly what Serialize returns plus a trailing line break. Totals
        ''' whose Specified flag is False are absent from it too.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As StreamWriter = Nothing
            Try
                Dim xmlString As String = Serialize()
                Dim info As FileInfo = New FileInfo(fileName)
                streamWriter = info.CreateText
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If (Not streamWriter Is Nothing) Then
                    streamWriter.Dispose()
                End If
            End Try
        End Sub

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestos, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                LoadFromFile = True
            Catch ex As Exception
                exception = ex
                LoadFromFile = False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestos) As Boolean
            Dim ex As Exception = Nothing
            LoadFromFile = LoadFromFile(fileName, obj, ex)
        End Function

        ''' <summary>
        ''' Being Shared, this always parses as ComprobanteImpuestos, even when called through a
        ''' subclass name.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestos
            Dim fileStream As FileStream = Nothing
            Dim xmlFileStream As StreamReader = Nothing
            Try
                fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                xmlFileStream = New StreamReader(fileStream)
                Dim data As String = xmlFileStream.ReadToEnd()
                xmlFileStream.Close()
                fileStream.Close()
                LoadFromFile = ComprobanteImpuestos.Deserialize(data)
            Finally
                If (Not fileStream Is Nothing) Then
                    fileStream.Dispose()
                End If
                If (Not xmlFileStream Is Nothing) Then
                    xmlFileStream.Dispose()
                End If
            End Try
        End Function

#End Region

    End Class

    ''' <summary>
    ''' A single withholding entry with two attributes. Inside ComprobanteImpuestos it appears as a
    ''' Retencion child of Retenciones, and on its own it serializes as a standalone document.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"), _
     System.Serializable(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
    Public Class ComprobanteImpuestosRetencion

        ''' <summary>
        ''' Backing value for impuesto. Its XML text comes from the serializer's mapping of the
        ''' ComprobanteImpuestosRetencionImpuesto type.
        ''' </summary>
        Private impuestoField As ComprobanteImpuestosRetencionImpuesto

        ''' <summary>
        ''' importe has no Specified companion, so the attribute is always written. An entry whose
        ''' amount was never set serializes as importe="0".
        ''' </summary>
        Private importeField As Decimal

        ''' <summary>
        ''' Written as an attribute of the entry element instead of a nested element.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property impuesto() As ComprobanteImpuestosRetencionImpuesto
            Get
                Return Me.impuestoField
            End Get
            Set(ByVal value As ComprobanteImpuestosRetencionImpuesto)
                Me.impuestoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property importe() As Decimal
            Get
                Return Me.importeField
            End Get
            Set(ByVal value As Decimal)
                Me.importeField = value
            End Set
        End Property

#Region "Serializar/Deserializar"
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If sSerializer Is Nothing Then

                    ' This serializer is separate from the one in ComprobanteImpuestos and is used
                    ' only when an entry is handled on its own.
                    sSerializer = New XmlSerializer(GetType(ComprobanteImpuestosRetencion))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current ComprobanteImpuestosRetencion object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Dim memStream As MemoryStream = Nothing
            Dim xmlReader As StreamReader = Nothing
            Try
                memStream = New MemoryStream()
                ' The output is a complete XML document for one entry, with this class's element
                ' as its root.
                Serializer.Serialize(memStream, Me)

                memStream.Seek(0, SeekOrigin.Begin)
                xmlReader = New StreamReader(memStream)

                Serialize = xmlReader.ReadToEnd
            Finally
                If (Not xmlReader Is Nothing) Then
                    xmlReader.Dispose()
                End If

                If (Not memStream Is Nothing) Then
                    memStream.Dispose()
                End If
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Deserialize = True
            Catch ex As Exception
                exception = ex
                Deserialize = False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosRetencion) As Boolean
            Dim ex As Exception = Nothing
            Deserialize = Deserialize(xml, obj, ex)
        End Function

        ''' <summary>
        ''' Expects a document whose root is a single entry. Text cut out of a larger
        ''' ComprobanteImpuestos document must still form a full, well-formed document with a
        ''' matching root to parse.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosRetencion
            Dim stringReader As StringReader = Nothing
            Try
                stringReader = New StringReader(xml)
                Deserialize = CType(ComprobanteImpuestosRetencion.Serializer.Deserialize(XmlReader.Create(stringReader)), ComprobanteImpuestosRetencion)
            Finally
                If (Not stringReader Is Nothing) Then
                    stringReader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Serializes current ComprobanteImpuestosRetencion object into file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                SaveToFile = True
            Catch ex As Exception
                exception = ex
                SaveToFile = False
            End Try
        End Function

        ''' <summary>
        ''' Overwrites fileName with one serialized entry. Like the other classes, it serializes
        ''' before touching the file, so a failure leaves the old content in place.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As StreamWriter = Nothing
            Try
                Dim xmlString As String = Serialize()
                Dim info As FileInfo = New FileInfo(fileName)
                streamWriter = info.CreateText
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If (Not streamWriter Is Nothing) Then
                    streamWriter.Dispose()
                End If
            End Try
        End Sub

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                LoadFromFile = True
            Catch ex As Exception
                exception = ex
                LoadFromFile = False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosRetencion) As Boolean
            Dim ex As Exception = Nothing
            LoadFromFile = LoadFromFile(fileName, obj, ex)
        End Function

        ''' <summary>
        ''' Reads the full file, releases it, and then parses. A file holding a whole
        ''' ComprobanteImpuestos document fails the root check instead of yielding its first entry.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestosRetencion
            Dim fileStream As FileStream = Nothing
            Dim xmlFileStream As StreamReader = Nothing
            Try
                fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                xmlFileStream = New StreamReader(fileStream)
                Dim data As String = xmlFileStream.ReadToEnd()
                xmlFileStream.Close()
                fileStream.Close()
                LoadFromFile = ComprobanteImpuestosRetencion.Deserialize(data)
            Finally
                If (Not fileStream Is Nothing) Then
                    fileStream.Dispose()
                End If
                If (Not xmlFileStream Is Nothing) Then
                    xmlFileStream.Dispose()
                End If
            End Try
        End Function

#End Region

    End Class

End Namespace
