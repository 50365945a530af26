' Defines three XML-serializable types for part of a voucher document: the issuer with its fiscal
' and issuing addresses, the tax summary with withholding and transfer lists and totals, and a
' single withholding entry. Each class carries its own copy of the same serialization helpers,
' built on one lazily created XmlSerializer per class. Serialize turns an instance into an XML
' string, and SaveToFile writes that string to disk. LoadFromFile reads a whole file into memory
' and hands the text to Deserialize. The Boolean overloads wrap the throwing versions, so callers
' can choose between catching exceptions and checking a result flag.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.ComponentModel

Namespace EntityObjects.cfdv2

    ''' <summary>
    '''  Comprobante emisor
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.6387"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")> _
    Public Class ComprobanteEmisor

        ''' <summary>
        ''' Both address objects exist as soon as an instance is built, so the serializer writes the
        ''' DomicilioFiscal and ExpedidoEn elements unless a caller sets either property to Nothing.
        ''' </summary>
        Private domicilioFiscalField As t_UbicacionFiscal
        Private expedidoEnField As New t_Ubicacion


        Private rfcField As String

        Private nombreField As String

        ''' <summary>
        ''' The fiscal address is created here, while ExpedidoEn is created by its field
        ''' initializer, and both run before any caller code; code that reads either property after
        ''' construction can rely on a non-null value.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.domicilioFiscalField = New t_UbicacionFiscal
        End Sub

        ''' <summary>
        ''' Order fixes element sequence: DomicilioFiscal (0) is always written before ExpedidoEn
        ''' (1), whatever order the properties are declared or assigned in.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
        Public Property DomicilioFiscal() As t_UbicacionFiscal
            Get
                Return Me.domicilioFiscalField
            End Get
            Set(value As t_UbicacionFiscal)
                Me.domicilioFiscalField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=1)> _
        Public Property ExpedidoEn() As t_Ubicacion
            Get
                Return Me.expedidoEnField
            End Get
            Set(value As t_Ubicacion)
                Me.expedidoEnField = value
            End Set
        End Property

        ''' <summary>
        ''' rfc and nombre are written as attributes of the issuer element; a Nothing value leaves
        ''' the attribute out.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property rfc() As String
            Get
                Return Me.rfcField
            End Get
            Set(value As String)
                Me.rfcField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property nombre() As String
            Get
                Return Me.nombreField
            End Get
            Set(value As String)
                Me.nombreField = value
            End Set
        End Property


#Region "Serializador"

        ''' <summary>
        ''' Shared per class, so every ComprobanteEmisor instance reuses one serializer; the other
        ''' classes here keep their own separate cache.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer

        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                ' Built on first use only, which delays the cost of building the serializer until
                ' the first Serialize, Deserialize or LoadFromFile call.
                If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(ComprobanteEmisor))
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes into a memory buffer, then reads the bytes back as text; the StreamReader
        ''' detects the encoding the serializer wrote.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ms = New MemoryStream
                Serializer.Serialize(ms, Me)
                ' The serializer leaves the position at the end of the buffer; without rewinding,
                ' ReadToEnd would return an empty string.
                ms.Seek(0, SeekOrigin.Begin)
                sr = New StreamReader(ms)
                Return sr.ReadToEnd()
            Finally
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Never throws: on any failure obj stays Nothing, the caught exception is handed back, and
        ''' the result is False.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteEmisor, ByRef exception As Exception) As Boolean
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
        ''' Same as the three-argument form, but the failure reason is discarded and only the flag
        ''' reaches the caller.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteEmisor) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Throws on bad input: a Nothing string fails when the StringReader is built, and
        ''' malformed XML or a root element that does not match this type surfaces from
        ''' XmlSerializer, usually as InvalidOperationException.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteEmisor
            Dim xr As StringReader = Nothing
            Try
                xr = New StringReader(xml)
                Dim obj As ComprobanteEmisor = CType(Serializer.Deserialize(XmlReader.Create(xr)), ComprobanteEmisor)
                Return obj
            Finally
                If xr IsNot Nothing Then xr.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Wraps SaveToFile(fileName): any IO or serialization error is returned through exception
        ''' with a False result instead of being thrown.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Serializes before opening the file, so a serialization error leaves any existing file
        ''' untouched; once CreateText runs, an existing file is overwritten.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As StreamWriter = Nothing
            Try
                Dim xmlString As String = Serialize()
                Dim fileInfo As New FileInfo(fileName)
                streamWriter = fileInfo.CreateText
                ' WriteLine puts a line break after the XML text; LoadFromFile reads this back
                ' along with the rest of the file.
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If streamWriter IsNot Nothing Then streamWriter.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' obj is reset to Nothing before the attempt, so a missing file or bad content yields
        ''' Nothing and False, never a partly filled object.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteEmisor, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteEmisor) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' The whole file is read and both streams are closed before parsing, so the file handle is
        ''' released even when Deserialize then throws; FileMode.Open makes a missing file throw.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteEmisor
            Dim fileStream As FileStream = Nothing
            Dim xr As StreamReader = Nothing
            Try
                fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                xr = New StreamReader(fileStream)
                Dim xmlString As String = xr.ReadToEnd
                xr.Close()
                fileStream.Close()
                Return Deserialize(xmlString)
            Finally
                If fileStream IsNot Nothing Then fileStream.Dispose()
                If xr IsNot Nothing Then xr.Dispose()
            End Try
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Tax summary: holds the lists of withholdings and transfers plus the two totals, each total
    ''' paired with a Specified flag that controls whether it is written.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.6387"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")> _
    Public Class ComprobanteImpuestos

        ''' <summary>
        ''' Both lists are created in the constructor, so Add can be called directly on a new
        ''' instance.
        ''' </summary>
        Private retencionesField As System.Collections.Generic.List(Of ComprobanteImpuestosRetencion)

        Private trasladosField As System.Collections.Generic.List(Of ComprobanteImpuestosTraslado)

        Private totalImpuestosRetenidosField As Decimal

        ''' <summary>
        ''' Follows the XmlSerializer pattern where a Boolean property named after another property
        ''' plus Specified decides whether that value is emitted; it starts False.
        ''' </summary>
        Private totalImpuestosRetenidosFieldSpecified As Boolean

        Private totalImpuestosTrasladadosField As Decimal

        Private totalImpuestosTrasladadosFieldSpecified As Boolean

        ''' <summary>
        ''' Because the lists start empty rather than Nothing, serializing a fresh instance still
        ''' writes empty Retenciones and Traslados wrapper elements.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.trasladosField = New System.Collections.Generic.List(Of ComprobanteImpuestosTraslado)
            Me.retencionesField = New System.Collections.Generic.List(Of ComprobanteImpuestosRetencion)
        End Sub


        ''' <summary>
        ''' Each list item is written as a Retencion child inside a Retenciones wrapper; IsNullable
        ''' False means a Nothing item gets no nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Retencion", IsNullable:=False), System.Xml.Serialization.XmlArrayAttribute(Order:=0)> _
        Public Property Retenciones() As System.Collections.Generic.List(Of ComprobanteImpuestosRetencion)
            Get
                Return Me.retencionesField
            End Get
            Set(value As System.Collections.Generic.List(Of ComprobanteImpuestosRetencion))
                Me.retencionesField = value
            End Set
        End Property

        ''' <summary>
        ''' Order 1 places the Traslados wrapper after Retenciones; each item is written as a
        ''' Traslado element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=1),
         System.Xml.Serialization.XmlArrayItemAttribute("Traslado", IsNullable:=False)>
        Public Property Traslados() As System.Collections.Generic.List(Of ComprobanteImpuestosTraslado)
            Get
                Return Me.trasladosField
            End Get
            Set(value As System.Collections.Generic.List(Of ComprobanteImpuestosTraslado))
                Me.trasladosField = value
            End Set
        End Property

        ''' <summary>
        ''' The value is emitted only while totalImpuestosRetenidosSpecified is True; setting the
        ''' amount alone is not enough, for example 150.00 with the flag still False produces no
        ''' attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property totalImpuestosRetenidos() As Decimal
            Get
                Return Me.totalImpuestosRetenidosField
            End Get
            Set(value As Decimal)
                Me.totalImpuestosRetenidosField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML; the serializer reads it on output and
        ''' sets it to True on input when the attribute is present.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property totalImpuestosRetenidosSpecified() As Boolean
            Get
                Return Me.totalImpuestosRetenidosFieldSpecified
            End Get
            Set(value As Boolean)
                Me.totalImpuestosRetenidosFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' As with withholdings, the transferred total is written only when
        ''' totalImpuestosTrasladadosSpecified is True, so a real value of 0 still needs the flag
        ''' set to appear.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property totalImpuestosTrasladados() As Decimal
            Get
                Return Me.totalImpuestosTrasladadosField
            End Get
            Set(value As Decimal)
                Me.totalImpuestosTrasladadosField = value
            End Set
        End Property

        ''' <summary>
        ''' After deserialization, False means the document had no total-transferred attribute,
        ''' which tells it apart from an explicit zero.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property totalImpuestosTrasladadosSpecified() As Boolean
            Get
                Return Me.totalImpuestosTrasladadosFieldSpecified
            End Get
            Set(value As Boolean)
                Me.totalImpuestosTrasladadosFieldSpecified = value
            End Set
        End Property




#Region "Serializador"

        ''' <summary>
        ''' Shared cache for the tax summary serializer, filled on first access by the property
        ''' below.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer

        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(ComprobanteImpuestos))
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Produces the full XML text of the tax summary, including both lists and any totals whose
        ''' Specified flag is set.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ms = New MemoryStream
                Serializer.Serialize(ms, Me)
                ms.Seek(0, SeekOrigin.Begin)
                sr = New StreamReader(ms)
                Return sr.ReadToEnd()
            Finally
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Returns False and hands back the exception instead of throwing; obj is Nothing whenever
        ''' the result is False.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestos, ByRef exception As Exception) As Boolean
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

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestos) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' The caller gets the exception directly, for example when the root element does not match
        ''' or a decimal attribute cannot be parsed.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestos
            Dim xr As StringReader = Nothing
            Try
                xr = New StringReader(xml)
                Dim obj As ComprobanteImpuestos = CType(Serializer.Deserialize(XmlReader.Create(xr)), ComprobanteImpuestos)
                Return obj
            Finally
                If xr IsNot Nothing Then xr.Dispose()
            End Try
        End Function

        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Serialization runs before the file is created or truncated, so a serialization error
        ''' leaves the target file unchanged.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As StreamWriter = Nothing
            Try
                Dim xmlString As String = Serialize()
                Dim fileInfo As New FileInfo(fileName)
                streamWriter = fileInfo.CreateText
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If streamWriter IsNot Nothing Then streamWriter.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Catches any load or parse failure and reports it through exception with a False result.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestos, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestos) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' Reads the complete text first, closes the file, then parses; parsing errors propagate to
        ''' the caller.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestos
            Dim fileStream As FileStream = Nothing
            Dim xr As StreamReader = Nothing
            Try
                fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                xr = New StreamReader(fileStream)
                Dim xmlString As String = xr.ReadToEnd
                xr.Close()
                fileStream.Close()
                Return Deserialize(xmlString)
            Finally
                If fileStream IsNot Nothing Then fileStream.Dispose()
                If xr IsNot Nothing Then xr.Dispose()
            End Try
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Single withholding line: a tax identifier and an amount, both written as attributes of one
    ''' Retencion element inside the summary's list.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.6387"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")> _
    Public Class ComprobanteImpuestosRetencion

        Private impuestoField As ComprobanteImpuestosRetencionImpuesto

        ''' <summary>
        ''' A Decimal with no Specified companion, so importe is always written, including a value
        ''' of 0 on a newly created entry.
        ''' </summary>
        Private importeField As Decimal


        ''' <summary>
        ''' The impuesto value is written as an attribute whose text comes from how the serializer
        ''' renders ComprobanteImpuestosRetencionImpuesto.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property impuesto() As ComprobanteImpuestosRetencionImpuesto
            Get
                Return Me.impuestoField
            End Get
            Set(value As ComprobanteImpuestosRetencionImpuesto)
                Me.impuestoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property importe() As Decimal
            Get
                Return Me.importeField
            End Get
            Set(value As Decimal)
                Me.importeField = value
            End Set
        End Property


#Region "Serializador"

        ''' <summary>
        ''' This class keeps its own cached serializer, separate from the caches of the issuer and
        ''' summary classes.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer

        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(ComprobanteImpuestosRetencion))
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes one entry as a standalone document, with its own root element rather than the
        ''' Retencion element used inside the summary list.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ms = New MemoryStream
                Serializer.Serialize(ms, Me)
                ' Rewinding is required before reading; without it the reader starts at the end of
                ' the written data and returns nothing.
                ms.Seek(0, SeekOrigin.Begin)
                sr = New StreamReader(ms)
                Return sr.ReadToEnd()
            Finally
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Never throws; success or failure is reported by the return value, and the caught
        ''' exception is returned through exception.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As Exception) As Boolean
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

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosRetencion) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Expects a standalone document for this type; a Retencion fragment taken from a summary
        ''' document is parsed against this type's own root element.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosRetencion
            Dim xr As StringReader = Nothing
            Try
                xr = New StringReader(xml)
                Dim obj As ComprobanteImpuestosRetencion = CType(Serializer.Deserialize(XmlReader.Create(xr)), ComprobanteImpuestosRetencion)
                Return obj
            Finally
                If xr IsNot Nothing Then xr.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Returns False instead of throwing when writing fails, for example on a bad path or a
        ''' denied write.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        ''' <summary>
        ''' CreateText truncates or creates the file only after Serialize has succeeded.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As StreamWriter = Nothing
            Try
                Dim xmlString As String = Serialize()
                Dim fileInfo As New FileInfo(fileName)
                streamWriter = fileInfo.CreateText
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If streamWriter IsNot Nothing Then streamWriter.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Resets both output parameters first, so a failed load always leaves obj as Nothing.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosRetencion) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' The whole file is read into memory and the stream is closed before Deserialize runs, so
        ''' a parse error does not keep the file open.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestosRetencion
            Dim fileStream As FileStream = Nothing
            Dim xr As StreamReader = Nothing
            Try
                fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                xr = New StreamReader(fileStream)
                Dim xmlString As String = xr.ReadToEnd
                xr.Close()
                fileStream.Close()
                Return Deserialize(xmlString)
            Finally
                If fileStream IsNot Nothing Then fileStream.Dispose()
                If xr IsNot Nothing Then xr.Dispose()
            End Try
        End Function

#End Region

    End Class

End Namespace
