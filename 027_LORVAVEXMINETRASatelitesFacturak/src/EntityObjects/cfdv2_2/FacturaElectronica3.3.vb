' Defines three XML-serializable data classes: an issuer tax-regime entry, a taxes block, and one
' retention entry inside that block. Each class stores its values in private fields behind
' properties that XmlSerializer maps to XML attributes or child elements. Each class also carries
' the same helpers: a shared XmlSerializer built on first use, Serialize and Deserialize between
' an instance and an XML string, SaveToFile and LoadFromFile built on those two, and a shallow
' Clone. The Boolean overloads wrap the throwing ones and hand back the result and any exception
' through ByRef parameters.
Namespace EntityObjects.cfdv2_2

    ''' <summary>
    ''' AnonymousType:=True keeps this type from being emitted as a named schema type, while it can
    ''' still be serialized directly as its own root element by the helpers below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),
        System.SerializableAttribute(),
        System.Diagnostics.DebuggerStepThroughAttribute(),
        System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.sat.gob.mx/cfd/2", AnonymousType:=True)>
    Public Class ComprobanteEmisorRegimenFiscal

        ''' <summary>
        ''' Holds the value written as the Regimen attribute; while it is Nothing, XmlSerializer
        ''' leaves the attribute out of the output.
        ''' </summary>
        Private regimenField As String

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Regimen() As String
            Get
                Return Me.regimenField
            End Get
            Set(ByVal value As String)
                Me.regimenField = value
            End Set
        End Property

        ''' <summary>
        ''' Shared by every instance of this class and filled on first use. Building an
        ''' XmlSerializer is costly because it generates serialization code for the type, so it is
        ''' reused instead of being rebuilt on each call.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                ' The serializer is built only when the field is still Nothing; every later call
                ' returns the same instance.
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteEmisorRegimenFiscal))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Writes this instance into an in-memory stream and reads it back as text, so the result
        ''' is a complete XML document with a declaration, not a fragment.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim xml As String
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing


            Try
                ms = New System.IO.MemoryStream
                ' XmlSerializer writes UTF-8 bytes here, and the StreamReader below decodes those
                ' bytes back into a String.
                Serializer.Serialize(ms, Me)
                ' After writing, the stream position sits at the end; without rewinding to 0,
                ' ReadToEnd would return an empty string.
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                sr = New System.IO.StreamReader(ms)
                xml = sr.ReadToEnd()
            Finally
                ' Disposing the reader also closes the memory stream it wraps; calling ms.Dispose
                ' afterwards has no further effect, so the order of these two blocks does not
                ' matter.
                If (Not sr Is Nothing) Then
                    sr.Dispose()
                End If

                If (Not ms Is Nothing) Then
                    ms.Dispose()
                End If
            End Try
            Return xml
        End Function

        ''' <summary>
        ''' Non-throwing form of Deserialize: returns True with obj set on success, or False with
        ''' obj left as Nothing and the caught exception in exception.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String,
                                           ByRef obj As ComprobanteEmisorRegimenFiscal, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            ' Both outputs are cleared before the attempt, so a caller that gets False never sees
            ' an object from an earlier call.
            obj = Nothing
            Try
                obj = ComprobanteEmisorRegimenFiscal.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String,
                                            ByRef obj As ComprobanteEmisorRegimenFiscal) As Boolean
            ' Passing the literal Nothing to the ByRef parameter makes VB use a temporary, so any
            ' exception is caught and then discarded; only the Boolean tells the caller about
            ' failure.
            Return ComprobanteEmisorRegimenFiscal.Deserialize(xml, obj, Nothing)
        End Function

        ''' <summary>
        ''' Throwing form: a Nothing xml fails in the StringReader constructor, and malformed XML or
        ''' a root element that does not match this type makes the serializer throw
        ''' InvalidOperationException.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteEmisorRegimenFiscal
            Dim sr As System.IO.StringReader = Nothing

            Try
                sr = New System.IO.StringReader(xml)
                Dim obj As ComprobanteEmisorRegimenFiscal = Nothing
                ' The serializer returns Object, so CType narrows it to this class; for this
                ' serializer the returned object can only be of this type.
                obj = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteEmisorRegimenFiscal)
                Return obj
            Finally
                If (Not sr Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Non-throwing wrapper over SaveToFile(fileName): True on success, otherwise False with
        ''' the error stored in exception.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String,
                                              ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The XML is built before the file is opened, so an error during serialization leaves any
        ''' existing file at that path unchanged.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As System.IO.StreamWriter = Nothing
            Dim xml As String
            Try
                xml = Serialize()
                ' CreateText creates the file or truncates an existing one and writes UTF-8 text.
                sw = New System.IO.FileInfo(fileName).CreateText()
                ' WriteLine adds a line terminator after the document; Deserialize accepts the
                ' trailing whitespace when the file is read back.
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If (Not sw Is Nothing) Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Non-throwing wrapper over LoadFromFile(fileName), following the same output rules as the
        ''' Boolean Deserialize above.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String,
                                               ByRef obj As ComprobanteEmisorRegimenFiscal, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String,
                                                ByRef obj As ComprobanteEmisorRegimenFiscal) As Boolean
            Return LoadFromFile(fileName, obj, Nothing)
        End Function

        ''' <summary>
        ''' Reads the whole file into a string and hands it to Deserialize(xml), so every parsing
        ''' error surfaces from there.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteEmisorRegimenFiscal
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                ' FileMode.Open throws FileNotFoundException when the path does not exist; nothing
                ' is created.
                fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                sr = New System.IO.StreamReader(fs)
                Dim xml As String
                xml = sr.ReadToEnd()
                ' Both streams are closed before parsing, so the file handle is released even if
                ' Deserialize then throws.
                sr.Close()
                fs.Close()
                Return Deserialize(xml)
            Finally
                ' These Dispose calls repeat the Close calls above on the success path and have no
                ' further effect; they matter only when reading fails before those Close calls
                ' run.
                If (Not fs Is Nothing) Then
                    fs.Dispose()
                End If

                If (Not sr Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' MemberwiseClone copies the fields one by one; the only field is a String, which cannot
        ''' be modified, so the copy behaves as an independent object.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteEmisorRegimenFiscal
            Return CType(Me.MemberwiseClone, ComprobanteEmisorRegimenFiscal)
        End Function

    End Class

    ''' <summary>
    ''' Groups the retention and transfer entries of the document together with their optional
    ''' totals.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),
        System.SerializableAttribute(),
        System.Diagnostics.DebuggerStepThroughAttribute(),
        System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.sat.gob.mx/cfd/2", AnonymousType:=True)>
    Public Class ComprobanteImpuestos

        ''' <summary>
        ''' Serialized as a wrapper element of Retencion children; the constructor creates it as an
        ''' empty list.
        ''' </summary>
        Private retencionesField As System.Collections.Generic.List(Of ComprobanteImpuestosRetencion)
        Private trasladosField As System.Collections.Generic.List(Of ComprobanteImpuestosTraslado)
        Private totalImpuestosRetenidosField As Decimal
        ''' <summary>
        ''' The Specified flags pair with the decimal totals that follow: XmlSerializer treats a
        ''' Boolean property named after another member plus Specified as the switch that decides
        ''' whether that member is written.
        ''' </summary>
        Private totalImpuestosRetenidosFieldSpecified As Boolean
        Private totalImpuestosTrasladadosField As Decimal
        Private totalImpuestosTrasladadosFieldSpecified As Boolean

        ''' <summary>
        ''' Both lists start out empty rather than Nothing, so callers can Add entries to a new
        ''' instance without a null check.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.trasladosField = New System.Collections.Generic.List(Of ComprobanteImpuestosTraslado)
            Me.retencionesField = New System.Collections.Generic.List(Of ComprobanteImpuestosRetencion)
        End Sub

        ''' <summary>
        ''' The property becomes a Retenciones wrapper element whose children are named Retencion;
        ''' IsNullable:=False means no child is written with xsi:nil.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Retencion", IsNullable:=False)>
        Public Property Retenciones() As System.Collections.Generic.List(Of ComprobanteImpuestosRetencion)
            Get
                Return Me.retencionesField
            End Get
            Set(ByVal value As System.Collections.Generic.List(Of ComprobanteImpuestosRetencion))
                Me.retencionesField = value
            End Set
        End Property

        ''' <summary>
        ''' Same wrapper shape as Retenciones, with Traslado children inside a Traslados element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Traslado", IsNullable:=False)>
        Public Property Traslados() As System.Collections.Generic.List(Of ComprobanteImpuestosTraslado)
            Get
                Return Me.trasladosField
            End Get
            Set(ByVal value As System.Collections.Generic.List(Of ComprobanteImpuestosTraslado))
                Me.trasladosField = value
            End Set
        End Property

        ''' <summary>
        ''' This value reaches the XML only while totalImpuestosRetenidosSpecified is True; decimals
        ''' are written in invariant culture and keep their scale, so 1234.50D is written as
        ''' "1234.50".
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property totalImpuestosRetenidos() As Decimal
            Get
                Return Me.totalImpuestosRetenidosField
            End Get
            Set(ByVal value As Decimal)
                Me.totalImpuestosRetenidosField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML. When an incoming document has the attribute,
        ''' the serializer sets the flag to True; when building an instance in code, the flag must
        ''' be set by hand.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property totalImpuestosRetenidosSpecified() As Boolean
            Get
                Return Me.totalImpuestosRetenidosFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.totalImpuestosRetenidosFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Example: with the value set to 160D but totalImpuestosTrasladadosSpecified left False,
        ''' the serialized element has no totalImpuestosTrasladados attribute at all.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property totalImpuestosTrasladados() As Decimal
            Get
                Return Me.totalImpuestosTrasladadosField
            End Get
            Set(ByVal value As Decimal)
                Me.totalImpuestosTrasladadosField = value
            End Set
        End Property

        ''' <summary>
        ''' Same rule as totalImpuestosRetenidosSpecified, applied to the transferred-tax total.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property totalImpuestosTrasladadosSpecified() As Boolean
            Get
                Return Me.totalImpuestosTrasladadosFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.totalImpuestosTrasladadosFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' A separate shared serializer for this type, built on first use and then reused, as in
        ''' ComprobanteEmisorRegimenFiscal.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteImpuestos))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes the whole block, including every Retencion and Traslado entry in the two
        ''' lists, into a single XML string.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim xml As String
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing


            Try
                ms = New System.IO.MemoryStream
                Serializer.Serialize(ms, Me)
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                sr = New System.IO.StreamReader(ms)
                xml = sr.ReadToEnd()
            Finally
                If (Not sr Is Nothing) Then
                    sr.Dispose()
                End If

                If (Not ms Is Nothing) Then
                    ms.Dispose()
                End If
            End Try
            Return xml
        End Function

        ''' <summary>
        ''' Clears obj and exception first, then reports failure through the return value instead of
        ''' throwing.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String,
                                           ByRef obj As ComprobanteImpuestos, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = ComprobanteImpuestos.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String,
                                           ByRef obj As ComprobanteImpuestos) As Boolean
            Return ComprobanteImpuestos.Deserialize(xml, obj, Nothing)
        End Function

        ''' <summary>
        ''' Produces a new instance whose lists are filled from the child elements of the
        ''' Retenciones and Traslados wrappers.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestos
            Dim sr As System.IO.StringReader = Nothing

            Try
                sr = New System.IO.StringReader(xml)
                Dim obj As ComprobanteImpuestos = Nothing
                obj = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteImpuestos)
                Return obj
            Finally
                If (Not sr Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Returns False and stores the caught exception instead of letting a file or serialization
        ''' error escape.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String,
                                             ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Overwrites the target file only after serialization has succeeded.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As System.IO.StreamWriter = Nothing
            Dim xml As String
            Try
                xml = Serialize()
                sw = New System.IO.FileInfo(fileName).CreateText()
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If (Not sw Is Nothing) Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Boolean form of LoadFromFile; on failure obj stays Nothing.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String,
                                              ByRef obj As ComprobanteImpuestos, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String,
                                               ByRef obj As ComprobanteImpuestos) As Boolean
            Return LoadFromFile(fileName, obj, Nothing)
        End Function

        ''' <summary>
        ''' Reads the file completely and closes it before parsing the text with Deserialize.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestos
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                sr = New System.IO.StreamReader(fs)
                Dim xml As String
                xml = sr.ReadToEnd()
                sr.Close()
                fs.Close()
                Return Deserialize(xml)
            Finally
                If (Not fs Is Nothing) Then
                    fs.Dispose()
                End If

                If (Not sr Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' The copy is shallow: it shares the same Retenciones and Traslados list objects with the
        ''' original, so adding or removing entries through one is visible through the other.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteImpuestos
            Return CType(Me.MemberwiseClone, ComprobanteImpuestos)
        End Function

    End Class

    ''' <summary>
    ''' One retention entry, written as a Retencion element inside the Retenciones wrapper of
    ''' ComprobanteImpuestos.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),
        System.SerializableAttribute(),
        System.Diagnostics.DebuggerStepThroughAttribute(),
        System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.sat.gob.mx/cfd/2", AnonymousType:=True)>
    Public Class ComprobanteImpuestosRetencion

        ''' <summary>
        ''' Written as the impuesto attribute.
        ''' </summary>
        Private impuestoField As ComprobanteImpuestosRetencionImpuesto
        Private importeField As Decimal

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property impuesto() As ComprobanteImpuestosRetencionImpuesto
            Get
                Return Me.impuestoField
            End Get
            Set(ByVal value As ComprobanteImpuestosRetencionImpuesto)
                Me.impuestoField = value
            End Set
        End Property

        ''' <summary>
        ''' Has no Specified flag, so this value is written on every serialization, including 0D.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property importe() As Decimal
            Get
                Return Me.importeField
            End Get
            Set(ByVal value As Decimal)
                Me.importeField = value
            End Set
        End Property

        ''' <summary>
        ''' Serializer for this type only, used when a single retention entry is serialized or read
        ''' on its own, outside a taxes block.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteImpuestosRetencion))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Turns a single retention entry into a complete XML document of its own, using the same
        ''' memory-stream round trip as the other classes.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim xml As String
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing


            Try
                ms = New System.IO.MemoryStream
                Serializer.Serialize(ms, Me)
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                sr = New System.IO.StreamReader(ms)
                xml = sr.ReadToEnd()
            Finally
                If (Not sr Is Nothing) Then
                    sr.Dispose()
                End If

                If (Not ms Is Nothing) Then
                    ms.Dispose()
                End If
            End Try
            Return xml
        End Function

        ''' <summary>
        ''' Non-throwing Deserialize for a single retention entry: obj and exception are reset
        ''' first, and failure comes back as False.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String,
                                      ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = ComprobanteImpuestosRetencion.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String,
                                      ByRef obj As ComprobanteImpuestosRetencion) As Boolean
            Return ComprobanteImpuestosRetencion.Deserialize(xml, obj, Nothing)
        End Function

        ''' <summary>
        ''' The root element of the input must be a lone retention element; a whole taxes block is
        ''' rejected by this serializer.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosRetencion
            Dim sr As System.IO.StringReader = Nothing

            Try
                sr = New System.IO.StringReader(xml)
                Dim obj As ComprobanteImpuestosRetencion = Nothing
                obj = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteImpuestosRetencion)
                Return obj
            Finally
                If (Not sr Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Wraps SaveToFile(fileName) and converts any exception into a False return.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String,
                                          ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Serializes first, then creates or truncates the file and writes the XML followed by a
        ''' newline.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As System.IO.StreamWriter = Nothing
            Dim xml As String
            Try
                xml = Serialize()
                sw = New System.IO.FileInfo(fileName).CreateText()
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If (Not sw Is Nothing) Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Boolean form of LoadFromFile for a single retention entry.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String,
                                           ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String,
                                           ByRef obj As ComprobanteImpuestosRetencion) As Boolean
            Return LoadFromFile(fileName, obj, Nothing)
        End Function

        ''' <summary>
        ''' Opens the existing file read-only, reads all of it, releases it, and then parses the
        ''' text.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestosRetencion
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                sr = New System.IO.StreamReader(fs)
                Dim xml As String
                xml = sr.ReadToEnd()
                sr.Close()
                fs.Close()
                Return Deserialize(xml)
            Finally
                If (Not fs Is Nothing) Then
                    fs.Dispose()
                End If

                If (Not sr Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Shallow copy of the entry; the importe Decimal is copied by value, and impuesto is
        ''' copied as the field holds it.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteImpuestosRetencion
            Return CType(Me.MemberwiseClone, ComprobanteImpuestosRetencion)
        End Function

    End Class
End Namespace
