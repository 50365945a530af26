' Two XML-serializable classes hold tax entries as XML attributes. The first holds a tax code and
' an amount; the second adds a factor type and a rate-or-quota. Each class keeps one shared
' XmlSerializer, built lazily, that its string methods and file methods all use. Serialize writes
' the instance to memory and decodes it into a string, and Deserialize parses a string back.
' SaveToFile and LoadFromFile wrap those two around a file. Overloads that take a ByRef exception
' catch any failure and return False instead of throwing, and overloads without an encoding use
' UTF-8.
Namespace EntityObjects.cfdv3_3

    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
    Public Class ComprobanteImpuestosRetencion

#Region " Propiedades "
        ''' <summary>
        ''' Stored as raw text and written out as given; nothing here checks it against a list of
        ''' valid codes.
        ''' </summary>
        Private impuestoField As String

        ''' <summary>
        ''' Decimal is a value type, so an instance whose Importe was never set still serializes it
        ''' as Importe="0", and a parsed element that lacks the attribute reads back as 0.
        ''' </summary>
        Private importeField As Decimal

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property Impuesto() As String
            Get
                Return Me.impuestoField
            End Get
            Set(value As String)
                Me.impuestoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property Importe() As Decimal
            Get
                Return Me.importeField
            End Get
            Set(value As Decimal)
                Me.importeField = value
            End Set
        End Property
#End Region

#Region " Serializacion "

        ''' <summary>
        ''' Cached per class and shared by every instance, because building an XmlSerializer for a
        ''' type is costly.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
        ''' <summary>
        ''' Builds the serializer on first access and returns the same object afterwards, so every
        ''' later Serialize and Deserialize call reuses it.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteImpuestosRetencion))
                End If
                Return sSerializer
            End Get
        End Property


        ''' <summary>
        ''' Serializes through an XmlWriter into a MemoryStream so that the encoding given here
        ''' controls both the bytes written and the encoding named in the XML declaration. The bytes
        ''' are then decoded back into a String with the same encoding.
        ''' </summary>
        Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                Dim xml As String
                ms = New System.IO.MemoryStream
                Dim xs As New System.Xml.XmlWriterSettings
                xs.Encoding = encoding
                Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, xs)
                Serializer.Serialize(writer, Me)
                ' After writing, the stream position sits at the end, and without this rewind
                ' ReadToEnd would return an empty string.
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                ' Decoding with the same encoding the writer used keeps the text as written; a
                ' leading byte-order mark is consumed by the reader rather than returned in the
                ' string.
                sr = New System.IO.StreamReader(ms, encoding)
                xml = sr.ReadToEnd()
                Return xml
            Finally
                ' The Finally block runs after the Return value has been computed, so both streams
                ' are released on success as well as when serialization throws.
                If sr IsNot Nothing Then
                    sr.Dispose()
                End If

                If ms IsNot Nothing Then
                    ms.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Defaults to UTF-8, which is also what every encoding-less file overload passes down.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Return Me.Serialize(System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Try-style wrapper: both outputs are cleared first, so on failure obj is Nothing and
        ''' exception holds the cause, and the method returns False rather than propagating anything
        ''' derived from System.Exception.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As System.Exception) As Boolean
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

        ''' <summary>
        ''' Passes Nothing for the exception argument, so the cause of a failure is discarded and
        ''' the caller only sees False.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosRetencion) As Boolean
            Return ComprobanteImpuestosRetencion.Deserialize(xml, obj, Nothing)
        End Function

        ''' <summary>
        ''' Throws on malformed XML or content the serializer cannot map to this class
        ''' (XmlSerializer reports these as InvalidOperationException). A Nothing argument makes the
        ''' StringReader constructor throw ArgumentNullException.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosRetencion
            Dim sr As System.IO.StringReader = Nothing
            Try
                sr = New System.IO.StringReader(xml)
                Return CType(ComprobanteImpuestosRetencion.Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteImpuestosRetencion)
            Finally
                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Returns True only when the whole write completed, and returns False with the caught
        ''' exception otherwise.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Me.SaveToFile(fileName, encoding)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
        End Sub

        ''' <summary>
        ''' Serializes before opening the file, so a serialization failure never touches an existing
        ''' file. The False argument truncates any existing file instead of appending.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
            Dim sw As System.IO.StreamWriter = Nothing
            Try
                Dim xml As String = Me.Serialize(encoding)
                sw = New System.IO.StreamWriter(fileName, False, encoding)
                ' WriteLine adds a line terminator after the XML. Re-encoding the string with the
                ' same encoding keeps the file bytes consistent with the declaration the writer
                ' emitted.
                sw.WriteLine(xml)
                ' Close flushes the buffered text to disk; the Dispose in Finally only matters
                ' when an exception skipped this line.
                sw.Close()
            Finally
                If sw IsNot Nothing Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Same try-pattern as the Deserialize wrapper: obj is Nothing and the exception is
        ''' returned when opening, reading or parsing fails.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = ComprobanteImpuestosRetencion.LoadFromFile(fileName, encoding)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As System.Exception) As Boolean
            Return ComprobanteImpuestosRetencion.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosRetencion) As Boolean
            Return ComprobanteImpuestosRetencion.LoadFromFile(fileName, obj, Nothing)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestosRetencion
            Return ComprobanteImpuestosRetencion.LoadFromFile(fileName, System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' FileMode.Open requires the file to exist, so a missing file throws
        ''' FileNotFoundException. The StreamReader also honours a byte-order mark in the file,
        ''' which can override the encoding argument.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As ComprobanteImpuestosRetencion
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As IO.StreamReader = Nothing
            Dim xml As String
            Try
                fs = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                sr = New System.IO.StreamReader(fs, encoding)
                xml = sr.ReadToEnd()
                sr.Close()
                fs.Close()
                ' Parsing happens after both streams are closed, so a parse error propagates to
                ' the caller without leaving the file open.
                Return ComprobanteImpuestosRetencion.Deserialize(xml)
            Finally
                If fs IsNot Nothing Then
                    fs.Dispose()
                End If

                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try
        End Function

#End Region

    End Class

    <System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0")> _
    Public Class ComprobanteImpuestosTraslado

#Region " Propiedades "
        Private impuestoField As String

        ''' <summary>
        ''' Written as an XML attribute through however XmlSerializer maps the c_TipoFactor type;
        ''' this class assigns it no default of its own.
        ''' </summary>
        Private tipoFactorField As c_TipoFactor

        ''' <summary>
        ''' XmlSerializer writes decimals with culture-invariant formatting and keeps their scale,
        ''' so 0.160000 is written as TasaOCuota="0.160000" regardless of the machine's regional
        ''' settings.
        ''' </summary>
        Private tasaOCuotaField As Decimal

        ''' <summary>
        ''' Stored exactly as assigned; nothing in this class computes it from TasaOCuota or checks
        ''' that the two agree.
        ''' </summary>
        Private importeField As Decimal

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property Impuesto() As String
            Get
                Return Me.impuestoField
            End Get
            Set(value As String)
                Me.impuestoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property TipoFactor() As c_TipoFactor
            Get
                Return Me.tipoFactorField
            End Get
            Set(value As c_TipoFactor)
                Me.tipoFactorField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property TasaOCuota() As Decimal
            Get
                Return Me.tasaOCuotaField
            End Get
            Set(value As Decimal)
                Me.tasaOCuotaField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property Importe() As Decimal
            Get
                Return Me.importeField
            End Get
            Set(value As Decimal)
                Me.importeField = value
            End Set
        End Property
#End Region

#Region " Serializacion "

        ''' <summary>
        ''' Separate from the cache in ComprobanteImpuestosRetencion, because each serializer is
        ''' bound to a single type.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteImpuestosTraslado))
                End If
                Return sSerializer
            End Get
        End Property


        ''' <summary>
        ''' Same memory round trip as ComprobanteImpuestosRetencion.Serialize, and every attribute
        ''' of this class, including TipoFactor, ends up in the resulting string.
        ''' </summary>
        Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                Dim xml As String
                ms = New System.IO.MemoryStream
                Dim xs As New System.Xml.XmlWriterSettings
                xs.Encoding = encoding
                Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, xs)
                Serializer.Serialize(writer, Me)
                ' Rewinding is required here too; otherwise the reader starts at the end of the
                ' stream and the result is empty.
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                sr = New System.IO.StreamReader(ms, encoding)
                xml = sr.ReadToEnd()
                Return xml
            Finally
                If sr IsNot Nothing Then
                    sr.Dispose()
                End If

                If ms IsNot Nothing Then
                    ms.Dispose()
                End If
            End Try
        End Function

        Public Overridable Function Serialize() As String
            Return Me.Serialize(System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Returns False and hands back the caught exception instead of throwing; obj is Nothing
        ''' whenever the result is False.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = ComprobanteImpuestosTraslado.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosTraslado) As Boolean
            Return ComprobanteImpuestosTraslado.Deserialize(xml, obj, Nothing)
        End Function

        ''' <summary>
        ''' The caller owns the returned instance; the shared serializer keeps no reference to it.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosTraslado
            Dim sr As System.IO.StringReader = Nothing
            Try
                sr = New System.IO.StringReader(xml)
                Return CType(ComprobanteImpuestosTraslado.Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteImpuestosTraslado)
            Finally
                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Wraps the throwing SaveToFile overload, so a failure can leave a file that has been
        ''' truncated or only partly written.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Me.SaveToFile(fileName, encoding)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            Return Me.SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Me.SaveToFile(fileName, System.Text.Encoding.UTF8)
        End Sub

        ''' <summary>
        ''' The output file's contents are replaced completely on every call.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
            Dim sw As System.IO.StreamWriter = Nothing
            Try
                Dim xml As String = Me.Serialize(encoding)
                sw = New System.IO.StreamWriter(fileName, False, encoding)
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If sw IsNot Nothing Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' On any failure the caller gets False, obj stays Nothing, and exception carries the
        ''' cause.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = ComprobanteImpuestosTraslado.LoadFromFile(fileName, encoding)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As System.Exception) As Boolean
            Return ComprobanteImpuestosTraslado.LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosTraslado) As Boolean
            Return ComprobanteImpuestosTraslado.LoadFromFile(fileName, obj, Nothing)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestosTraslado
            Return ComprobanteImpuestosTraslado.LoadFromFile(fileName, System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Reads the whole file into memory before parsing, so file size limits come only from
        ''' available memory.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As ComprobanteImpuestosTraslado
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As IO.StreamReader = Nothing
            Dim xml As String
            Try
                fs = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                sr = New System.IO.StreamReader(fs, encoding)
                xml = sr.ReadToEnd()
                sr.Close()
                fs.Close()
                ' Delegates to Deserialize, so format errors surface as the same exceptions that
                ' method throws.
                Return ComprobanteImpuestosTraslado.Deserialize(xml)
            Finally
                If fs IsNot Nothing Then
                    fs.Dispose()
                End If

                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try
        End Function

#End Region

    End Class

End Namespace
