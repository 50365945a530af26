' Maps a tax block to objects: it holds lists of transferred (Traslado) and withheld (Retencion)
' tax lines, plus two totals, all as XML attributes and child elements. Each class converts itself
' to and from XML strings and files through its own cached XmlSerializer. A ComprobanteImpuestos
' serializes its two lists as nested Traslados and Retenciones wrapper elements, so its serializer
' also handles the item classes. ComprobanteImpuestosRetencionesRetencion repeats the same string,
' file and clone helpers, so one withholding line can also be handled on its own. Boolean
' overloads wrap the throwing ones.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Namespace EntityObjects.XMLPelriVia
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
    Public Class ComprobanteImpuestos
        
        ''' <summary>
        ''' List behind the Traslados wrapper element. The constructor creates it, so it starts
        ''' empty rather than Nothing.
        ''' </summary>
        Private trasladosField As System.Collections.Generic.List(Of ComprobanteImpuestosTrasladosTraslado)
        
        ''' <summary>
        ''' List behind the Retenciones wrapper element, also created empty by the constructor.
        ''' </summary>
        Private retencionesField As System.Collections.Generic.List(Of ComprobanteImpuestosRetencionesRetencion)
        
        ''' <summary>
        ''' Totals are kept as strings, so no numeric parsing or formatting happens. For example,
        ''' "16.00" is written back exactly as "16.00".
        ''' </summary>
        Private totalImpuestosRetenidosField As String
        
        Private totalImpuestosTrasladadosField As String
        
        ''' <summary>
        ''' One serializer per class, shared by every instance of ComprobanteImpuestos.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        
        ''' <summary>
        ''' Creating both lists here means callers can Add to Traslados and Retenciones right away.
        ''' It also means XmlSerializer finds an existing list to fill when reading.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.retencionesField = New System.Collections.Generic.List(Of ComprobanteImpuestosRetencionesRetencion)
            Me.trasladosField = New System.Collections.Generic.List(Of ComprobanteImpuestosTrasladosTraslado)
        End Sub
        
        ''' <summary>
        ''' Written as a Traslados element holding one unqualified Traslado child per list item. If
        ''' the property is set to Nothing, the wrapper element is left out.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute("Traslado", GetType(ComprobanteImpuestosTrasladosTraslado), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property Traslados() As System.Collections.Generic.List(Of ComprobanteImpuestosTrasladosTraslado)
            Get
                Return Me.trasladosField
            End Get
            Set
                Me.trasladosField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same layout as Traslados, using Retenciones as the wrapper and Retencion as each item
        ''' element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute("Retencion", GetType(ComprobanteImpuestosRetencionesRetencion), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property Retenciones() As System.Collections.Generic.List(Of ComprobanteImpuestosRetencionesRetencion)
            Get
                Return Me.retencionesField
            End Get
            Set
                Me.retencionesField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written as an attribute on the root element. While it is Nothing, the attribute is
        ''' omitted.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property totalImpuestosRetenidos() As String
            Get
                Return Me.totalImpuestosRetenidosField
            End Get
            Set
                Me.totalImpuestosRetenidosField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same handling as totalImpuestosRetenidos. The value is not checked against the sum of
        ''' the Traslado items.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property totalImpuestosTrasladados() As String
            Get
                Return Me.totalImpuestosTrasladadosField
            End Get
            Set
                Me.totalImpuestosTrasladadosField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Built lazily on first access. Because the lists are typed, this serializer also maps
        ''' ComprobanteImpuestosTrasladosTraslado and ComprobanteImpuestosRetencionesRetencion.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteImpuestos))
                End If
                Return sSerializer
            End Get
        End Property
        
        ''' <summary>
        ''' Produces the whole block as one XML string, including the nested lists, by going through
        ''' a MemoryStream.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim xml As String
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ms = New System.IO.MemoryStream
                Serializer.Serialize(ms, Me)
                ' Rewinds the stream after writing. Otherwise the reader would start at the end
                ' and return an empty string.
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                sr = New System.IO.StreamReader(ms)
                xml = sr.ReadToEnd
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
                If (Not (ms) Is Nothing) Then
                    ms.Dispose()
                End If
            End Try
            Return xml
        End Function
        
        ''' <summary>
        ''' Resets obj and exception before trying, so after a False result obj is always Nothing.
        ''' Any parse error, or a Nothing xml, is caught and returned through exception.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestos, ByRef exception As System.Exception) As Boolean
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
        
        ''' <summary>
        ''' Convenience form that throws nothing and drops the exception details.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestos) As Boolean
            Dim exception As System.Exception = Nothing
            Return ComprobanteImpuestos.Deserialize(xml, obj, exception)
        End Function
        
        ''' <summary>
        ''' Throws on bad input. The StringReader is disposed in Finally whether parsing succeeds or
        ''' fails.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestos
            Dim sr As System.IO.StringReader = Nothing
            Try
                sr = New System.IO.StringReader(xml)
                ' The cast matches what the serializer returns, because this serializer was built
                ' for ComprobanteImpuestos.
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), ComprobanteImpuestos)
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function
        
        ''' <summary>
        ''' Reports any failure from the writing overload as False plus exception.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Me.SaveToFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function
        
        ''' <summary>
        ''' Serializes first, so a serialization error is raised before the file is opened.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim xmlstring As String
            Dim sw As System.IO.StreamWriter = Nothing
            Try
                xmlstring = Me.Serialize
                Dim fi As System.IO.FileInfo = New System.IO.FileInfo(fileName)
                ' Truncates any existing file with the same name before writing.
                sw = fi.CreateText
                sw.WriteLine(xmlstring)
                sw.Close()
            Finally
                If (Not (sw) Is Nothing) Then
                    sw.Dispose()
                End If
            End Try
        End Sub
        
        ''' <summary>
        ''' Mirrors the Deserialize wrapper, so file and parse errors both become False.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestos, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = ComprobanteImpuestos.LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function
        
        ''' <summary>
        ''' Drops the exception details and returns only success or failure.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestos) As Boolean
            Dim exception As System.Exception = Nothing
            Return ComprobanteImpuestos.LoadFromFile(fileName, obj, exception)
        End Function
        
        ''' <summary>
        ''' Reads the whole file into a string, closes it, then parses through Deserialize, so file
        ''' reads and string input follow the same parsing path.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestos
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                ' The file must already exist. A missing file throws, and only the Boolean
                ' overloads turn that into False.
                fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New System.IO.StreamReader(fs)
                Dim xmlstring As String = sr.ReadToEnd
                sr.Close()
                fs.Close()
                Return ComprobanteImpuestos.Deserialize(xmlstring)
            Finally
                If (Not (fs) Is Nothing) Then
                    fs.Dispose()
                End If
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function
        
        ''' <summary>
        ''' Shallow copy: the clone shares the same Traslados and Retenciones list objects. Adding a
        ''' Retencion to the clone's list therefore also shows it in the original.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteImpuestos
            Return CType(Me.MemberwiseClone, ComprobanteImpuestos)
        End Function
    End Class
    
    ''' <summary>
    ''' One withholding line, with the tax and the amount held as string attributes. It has its own
    ''' serializer, so it can also be read or written as a standalone XML document.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
    Public Class ComprobanteImpuestosRetencionesRetencion
        
        ''' <summary>
        ''' Tax identifier text, stored exactly as read. An empty value of Nothing omits the
        ''' attribute.
        ''' </summary>
        Private impuestoField As String
        
        ''' <summary>
        ''' Amount text, stored without numeric parsing or formatting.
        ''' </summary>
        Private importeField As String
        
        Private Shared sSerializer As XmlSerializer
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property impuesto() As String
            Get
                Return Me.impuestoField
            End Get
            Set
                Me.impuestoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property importe() As String
            Get
                Return Me.importeField
            End Get
            Set
                Me.importeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Separate from the ComprobanteImpuestos serializer and used only when this class is
        ''' handled on its own. It is created on first use.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteImpuestosRetencionesRetencion))
                End If
                Return sSerializer
            End Get
        End Property
        
        ''' <summary>
        ''' Serializes just this line as its own XML document, with its own declaration and root
        ''' element.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim xml As String
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ms = New System.IO.MemoryStream
                Serializer.Serialize(ms, Me)
                ' Rewinds so ReadToEnd sees the bytes that were just written.
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                sr = New System.IO.StreamReader(ms)
                xml = sr.ReadToEnd
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
                If (Not (ms) Is Nothing) Then
                    ms.Dispose()
                End If
            End Try
            Return xml
        End Function
        
        ''' <summary>
        ''' Clears both outputs first, then turns any exception into a False result.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosRetencionesRetencion, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = ComprobanteImpuestosRetencionesRetencion.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function
        
        ''' <summary>
        ''' Boolean-only form that discards the exception.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosRetencionesRetencion) As Boolean
            Dim exception As System.Exception = Nothing
            Return ComprobanteImpuestosRetencionesRetencion.Deserialize(xml, obj, exception)
        End Function
        
        ''' <summary>
        ''' Throws when the text is not well-formed XML or does not match this type.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosRetencionesRetencion
            Dim sr As System.IO.StringReader = Nothing
            Try
                sr = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), ComprobanteImpuestosRetencionesRetencion)
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function
        
        ''' <summary>
        ''' Returns False and fills exception when writing fails.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Me.SaveToFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function
        
        ''' <summary>
        ''' Overwrites the target file with the serialized XML, followed by a line break.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim xmlstring As String
            Dim sw As System.IO.StreamWriter = Nothing
            Try
                xmlstring = Me.Serialize
                Dim fi As System.IO.FileInfo = New System.IO.FileInfo(fileName)
                sw = fi.CreateText
                sw.WriteLine(xmlstring)
                sw.Close()
            Finally
                If (Not (sw) Is Nothing) Then
                    sw.Dispose()
                End If
            End Try
        End Sub
        
        ''' <summary>
        ''' Returns False, leaving obj as Nothing, when the file is missing or holds invalid XML.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosRetencionesRetencion, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = ComprobanteImpuestosRetencionesRetencion.LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function
        
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosRetencionesRetencion) As Boolean
            Dim exception As System.Exception = Nothing
            Return ComprobanteImpuestosRetencionesRetencion.LoadFromFile(fileName, obj, exception)
        End Function
        
        ''' <summary>
        ''' Reads the file as text and passes it to Deserialize. FileMode.Open throws if the file
        ''' does not exist.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestosRetencionesRetencion
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New System.IO.StreamReader(fs)
                Dim xmlstring As String = sr.ReadToEnd
                sr.Close()
                fs.Close()
                Return ComprobanteImpuestosRetencionesRetencion.Deserialize(xmlstring)
            Finally
                If (Not (fs) Is Nothing) Then
                    fs.Dispose()
                End If
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function
        
        ''' <summary>
        ''' Both fields are strings, which cannot be changed in place, so the shallow copy behaves
        ''' as an independent copy.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteImpuestosRetencionesRetencion
            Return CType(Me.MemberwiseClone, ComprobanteImpuestosRetencionesRetencion)
        End Function
    End Class
    
End Namespace
