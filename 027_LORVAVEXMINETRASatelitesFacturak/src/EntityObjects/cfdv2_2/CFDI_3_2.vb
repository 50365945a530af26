' Defines three XML-serializable types for an electronic invoice schema. The first is an open
' container for arbitrary extension elements on the voucher, the second is a line item carrying
' quantity, unit, identifier, description, unit value, amount and a mixed list of child elements,
' and the third is a per-line extension container that goes into that list. Each class has its own
' copy of the same helpers. Serialize and Deserialize convert between an instance and an XML
' string through a class-wide XmlSerializer that is built on first use, and SaveToFile and
' LoadFromFile wrap them with whole-file writes and reads. The ByRef overloads catch every
' exception and report failure through a Boolean result, and Clone returns a shallow copy that
' shares its lists with the original.
Imports System.Xml.Serialization
Imports System.IO
Namespace EntityObjects.cfdv2_2

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/2", AnonymousType:=True)>
    Public Class ComprobanteComplemento

        ''' <summary>
        ''' Holds the extension elements exactly as parsed, so any element in any namespace passes
        ''' through unchanged on a round trip.
        ''' </summary>
        Private anyField As List(Of System.Xml.XmlElement)

        ''' <summary>
        ''' XmlAnyElement makes the serializer put each child element that has no matching member
        ''' into this list, and write each list entry back out as a child element.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute()>
        Public Property Any() As List(Of System.Xml.XmlElement)
            Get
                Return Me.anyField
            End Get
            Set(ByVal value As List(Of System.Xml.XmlElement))
                Me.anyField = value
            End Set
        End Property

        ''' <summary>
        ''' The list is created here so callers can Add to Any on a new instance without checking
        ''' for Nothing.
        ''' </summary>
        Sub New()
            Me.anyField = New List(Of System.Xml.XmlElement)
        End Sub

#Region "Serializar/Deserializar"
        ''' <summary>
        ''' Serializes into a memory buffer and then reads that buffer back as text, so the result
        ''' is the complete XML document, including its declaration, as one string.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim sr As StreamReader = Nothing, ms As MemoryStream = Nothing

            Try
                ms = New MemoryStream
                Serializer.Serialize(ms, Me)
                ' The serializer leaves the position at the end of the buffer, so without
                ' rewinding ReadToEnd would return an empty string.
                ms.Seek(0, SeekOrigin.Begin)
                ' StreamReader decodes the bytes the serializer wrote, and it skips a byte-order
                ' mark if one is present.
                sr = New StreamReader(ms)
                Return sr.ReadToEnd()

            Finally
                ' Disposing the reader also closes the memory stream, and disposing that stream
                ' again afterwards is harmless.
                If (Not sr Is Nothing) Then
                    sr.Dispose()
                End If
                If (Not ms Is Nothing) Then
                    ms.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Never throws: on any failure obj stays Nothing, the caught exception goes into the
        ''' exception argument, and the result is False.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteComplemento, ByRef exception As Exception) As Boolean
            Deserialize = False
            exception = Nothing
            ' Both outputs are cleared before the attempt, so a caller that reuses variables never
            ' sees a stale object or exception after a failure.
            obj = Nothing

            Try
                obj = ComprobanteComplemento.Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteComplemento) As Boolean
            ' Passing Nothing as the ByRef exception argument makes the caught exception land in a
            ' temporary, so this overload only reports success or failure.
            Return Deserialize(xml, obj, Nothing)
        End Function

        ''' <summary>
        ''' Throws on bad input: a Nothing string fails in the StringReader constructor, and
        ''' malformed XML or XML that does not match this type fails inside the serializer.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteComplemento
            Dim sr As StringReader = Nothing

            Try
                sr = New StringReader(xml)
                ' The serializer returns Object, and the cast is needed because only a
                ' ComprobanteComplemento is expected for this serializer's type.
                Dim obj As ComprobanteComplemento = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteComplemento)
                Return obj
            Finally
                If (Not sr Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Catches every exception from the throwing overload and reports it through the ByRef
        ''' argument instead, returning True only when the file was fully written.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            SaveToFile = False
            exception = Nothing
            Try
                Me.SaveToFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As StreamWriter = Nothing
            ' The XML is produced before the file is opened, so if serialization fails an existing
            ' file at that path is left untouched.
            Dim content As String = Me.Serialize
            Try
                Dim oFileInfo As System.IO.FileInfo = New System.IO.FileInfo(fileName)
                ' CreateText creates the file or truncates an existing one, and it writes UTF-8
                ' text.
                sw = oFileInfo.CreateText()
                ' WriteLine adds a line terminator after the XML, so the file ends with one extra
                ' newline that LoadFromFile passes on to the parser.
                sw.WriteLine(content)
                sw.Close()
            Finally
                If (Not sw Is Nothing) Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Works like the Deserialize wrapper above, but covers the file read as well, so a missing
        ''' file also comes back as False with the exception set.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteComplemento, ByRef exception As Exception) As Boolean
            LoadFromFile = False
            exception = Nothing
            obj = Nothing
            Try
                obj = ComprobanteComplemento.LoadFromFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Any exception from the load is discarded, and the caller only learns whether obj was
        ''' filled.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteComplemento) As Boolean
            Return LoadFromFile(fileName, obj, Nothing)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteComplemento
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                ' FileMode.Open requires the file to exist and throws if it does not, and
                ' read-only access lets other readers open it too.
                fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs)
                Dim contents As String = sr.ReadToEnd()
                ' The file is read completely and closed before parsing, so the file handle is
                ' released even while deserialization runs or fails.
                sr.Close()
                fs.Close()
                Return ComprobanteComplemento.Deserialize(contents)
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
        ''' Shared per class, so every instance and every call uses the one serializer once it has
        ''' been built.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer

        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                ' Building an XmlSerializer for a type is costly, so it is created on first use
                ' and reused afterwards.
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteComplemento))
                End If
                Return sSerializer
            End Get
        End Property
#End Region

#Region "Cloneable"
        ''' <summary>
        ''' MemberwiseClone copies only the field reference, so the clone and the original share one
        ''' Any list and an Add on either shows up in both.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteComplemento
            Return CType(Me.MemberwiseClone, ComprobanteComplemento)
        End Function
#End Region

    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/2", AnonymousType:=True)>
    Public Class ComprobanteConcepto

        ''' <summary>
        ''' Holds the line item's child elements in document order, and each entry's runtime type
        ''' decides which element name is written for it.
        ''' </summary>
        Private itemsField As List(Of Object)

        ''' <summary>
        ''' Decimal attributes are written and read in invariant XML number format, and they are
        ''' always emitted even when left at 0.
        ''' </summary>
        Private cantidadField As Decimal

        Private unidadField As String

        Private noIdentificacionField As String

        Private descripcionField As String

        Private valorUnitarioField As Decimal

        Private importeField As Decimal

        ''' <summary>
        ''' The list is created here so callers can add child items to a new line item without a
        ''' null check.
        ''' </summary>
        Sub New()
            Me.itemsField = New List(Of Object)
        End Sub

        ''' <summary>
        ''' Each XmlElement entry maps one element name to one type, and on reading the element name
        ''' picks the object type to create. Serializing an entry of any type not listed here
        ''' throws.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("CuentaPredial", GetType(ComprobanteConceptoCuentaPredial)),
         System.Xml.Serialization.XmlElementAttribute("InformacionAduanera", GetType(t_InformacionAduanera)),
         System.Xml.Serialization.XmlElementAttribute("Parte", GetType(ComprobanteConceptoParte)),
         System.Xml.Serialization.XmlElementAttribute("ComplementoConcepto", GetType(ComprobanteConceptoComplementoConcepto))>
        Public Property Items() As List(Of Object)
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As List(Of Object))
                Me.itemsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property cantidad() As Decimal
            Get
                Return Me.cantidadField
            End Get
            Set(ByVal value As Decimal)
                Me.cantidadField = value
            End Set
        End Property

        ''' <summary>
        ''' A string attribute left as Nothing is omitted from the output, unlike the Decimal
        ''' attributes, which are always written.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property unidad() As String
            Get
                Return Me.unidadField
            End Get
            Set(ByVal value As String)
                Me.unidadField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property noIdentificacion() As String
            Get
                Return Me.noIdentificacionField
            End Get
            Set(ByVal value As String)
                Me.noIdentificacionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property descripcion() As String
            Get
                Return Me.descripcionField
            End Get
            Set(ByVal value As String)
                Me.descripcionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property valorUnitario() As Decimal
            Get
                Return Me.valorUnitarioField
            End Get
            Set(ByVal value As Decimal)
                Me.valorUnitarioField = value
            End Set
        End Property

        ''' <summary>
        ''' Stored independently of cantidad and valorUnitario, and nothing here derives or checks
        ''' it. For example, cantidad 2 and valorUnitario 10.50 leave importe at 0 until the caller
        ''' sets it to 21.00.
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

#Region "Serializar/Deserializar"
        ''' <summary>
        ''' Because Serialize is Overridable and SaveToFile calls Me.Serialize, a subclass override
        ''' also changes what gets saved to disk.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim sr As StreamReader = Nothing, ms As MemoryStream = Nothing

            Try
                ms = New MemoryStream
                Serializer.Serialize(ms, Me)
                ms.Seek(0, SeekOrigin.Begin)
                sr = New StreamReader(ms)
                Return sr.ReadToEnd()

            Finally
                If (Not sr Is Nothing) Then
                    sr.Dispose()
                End If
                If (Not ms Is Nothing) Then
                    ms.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' On failure obj is Nothing and False is returned, so callers should test the result
        ''' rather than rely on obj.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConcepto, ByRef exception As Exception) As Boolean
            Deserialize = False
            exception = Nothing
            obj = Nothing

            Try
                obj = ComprobanteConcepto.Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConcepto) As Boolean
            Return Deserialize(xml, obj, Nothing)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConcepto
            Dim sr As StringReader = Nothing

            Try
                sr = New StringReader(xml)
                ' Items are rebuilt from the child elements the serializer recognizes, and their
                ' attribute values go into the Decimal and String properties.
                Dim obj As ComprobanteConcepto = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteConcepto)
                Return obj
            Finally
                If (Not sr Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function

        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            SaveToFile = False
            exception = Nothing
            Try
                Me.SaveToFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Any existing file at fileName is overwritten with this line item's XML, and an exception
        ''' from serializing or writing propagates to the caller.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As StreamWriter = Nothing
            Dim content As String = Me.Serialize
            Try
                Dim oFileInfo As System.IO.FileInfo = New System.IO.FileInfo(fileName)
                sw = oFileInfo.CreateText()
                sw.WriteLine(content)
                sw.Close()
            Finally
                If (Not sw Is Nothing) Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConcepto, ByRef exception As Exception) As Boolean
            LoadFromFile = False
            exception = Nothing
            obj = Nothing
            Try
                obj = ComprobanteConcepto.LoadFromFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConcepto) As Boolean
            Return LoadFromFile(fileName, obj, Nothing)
        End Function

        ''' <summary>
        ''' Reads the whole file as text and then delegates to Deserialize, so the file content must
        ''' be the complete XML for one line item.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConcepto
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs)
                Dim contents As String = sr.ReadToEnd()
                sr.Close()
                fs.Close()
                Return ComprobanteConcepto.Deserialize(contents)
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
        ''' This cache is separate from the other classes' caches because each serializer is tied to
        ''' one root type.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer

        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteConcepto))
                End If
                Return sSerializer
            End Get
        End Property
#End Region

#Region "Cloneable"
        ''' <summary>
        ''' The shallow copy shares the Items list and the objects in it, so changing a child item
        ''' through the clone also changes the original.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteConcepto
            Return CType(Me.MemberwiseClone, ComprobanteConcepto)
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Per-line extension container, placed in a line item's Items list under the
    ''' ComplementoConcepto element name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/2", AnonymousType:=True)>
    Public Class ComprobanteConceptoComplementoConcepto

        ''' <summary>
        ''' Collects every child element of this container regardless of name or namespace, in the
        ''' order they appear.
        ''' </summary>
        Private anyField As List(Of System.Xml.XmlElement)

        Sub New()
            Me.anyField = New List(Of System.Xml.XmlElement)
        End Sub

        ''' <summary>
        ''' No other members are mapped, so all child content is captured here, and the serializer
        ''' writes each entry back as given.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute()>
        Public Property Any() As List(Of System.Xml.XmlElement)
            Get
                Return Me.anyField
            End Get
            Set(ByVal value As List(Of System.Xml.XmlElement))
                Me.anyField = value
            End Set
        End Property

#Region "Serializar/Deserializar"
        ''' <summary>
        ''' Produces this container as a standalone XML document, with the same rewind-then-read
        ''' sequence as the other two classes.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim sr As StreamReader = Nothing, ms As MemoryStream = Nothing

            Try
                ms = New MemoryStream
                Serializer.Serialize(ms, Me)
                ms.Seek(0, SeekOrigin.Begin)
                sr = New StreamReader(ms)
                Return sr.ReadToEnd()

            Finally
                If (Not sr Is Nothing) Then
                    sr.Dispose()
                End If
                If (Not ms Is Nothing) Then
                    ms.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Cleared outputs plus the caught exception mean that a False result always comes with obj
        ''' set to Nothing.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoComplementoConcepto, ByRef exception As Exception) As Boolean
            Deserialize = False
            exception = Nothing
            obj = Nothing

            Try
                obj = ComprobanteConceptoComplementoConcepto.Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoComplementoConcepto) As Boolean
            Return Deserialize(xml, obj, Nothing)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoComplementoConcepto
            Dim sr As StringReader = Nothing

            Try
                sr = New StringReader(xml)
                ' When this container is parsed on its own, its root element becomes the object
                ' and its children fill Any.
                Dim obj As ComprobanteConceptoComplementoConcepto = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteConceptoComplementoConcepto)
                Return obj
            Finally
                If (Not sr Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function

        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            SaveToFile = False
            exception = Nothing
            Try
                Me.SaveToFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Serializes first and only then creates or truncates the file, and the StreamWriter is
        ''' closed explicitly and disposed again in Finally, which is harmless.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As StreamWriter = Nothing
            Dim content As String = Me.Serialize
            Try
                Dim oFileInfo As System.IO.FileInfo = New System.IO.FileInfo(fileName)
                sw = oFileInfo.CreateText()
                sw.WriteLine(content)
                sw.Close()
            Finally
                If (Not sw Is Nothing) Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoComplementoConcepto, ByRef exception As Exception) As Boolean
            LoadFromFile = False
            exception = Nothing
            obj = Nothing
            Try
                obj = ComprobanteConceptoComplementoConcepto.LoadFromFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoComplementoConcepto) As Boolean
            Return LoadFromFile(fileName, obj, Nothing)
        End Function

        ''' <summary>
        ''' A missing file throws from the FileStream constructor, before any reader is created, so
        ''' only fs can be non-Nothing in Finally in that case.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoComplementoConcepto
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs)
                Dim contents As String = sr.ReadToEnd()
                sr.Close()
                fs.Close()
                Return ComprobanteConceptoComplementoConcepto.Deserialize(contents)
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
        ''' Created lazily by Serializer below and kept for the life of the application domain.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer

        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteConceptoComplementoConcepto))
                End If
                Return sSerializer
            End Get
        End Property
#End Region

#Region "Cloneable"
        ''' <summary>
        ''' The copy shares the Any list, so replace the list on the clone before editing it if the
        ''' two must stay independent.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteConceptoComplementoConcepto
            Return CType(Me.MemberwiseClone, ComprobanteConceptoComplementoConcepto)
        End Function
#End Region

    End Class

End Namespace
