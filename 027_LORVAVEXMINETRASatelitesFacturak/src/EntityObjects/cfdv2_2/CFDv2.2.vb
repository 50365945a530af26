' Defines three XML-serializable data classes: a line item's property-account entry, a line item's
' part, and the issuer with its addresses and regime list. Each class has the same set of helpers:
' a lazily built XmlSerializer shared by the class, Serialize to a string, Deserialize from a
' string, SaveToFile, LoadFromFile and a shallow Clone. The file helpers are layered on the string
' helpers: SaveToFile calls Serialize and writes the text, and LoadFromFile reads the text and
' calls Deserialize. The Boolean overloads wrap the throwing ones and turn any exception into a
' False result plus an optional exception out-parameter.
Imports System.CodeDom.Compiler
Imports System.Diagnostics
Imports System.IO
Imports System.Xml.Serialization


Namespace EntityObjects.cfdv2_2
''' <summary>
''' Holds one number, which XmlSerializer writes as an attribute of the element rather than as child
''' text.
''' </summary>
<Serializable(),
 DebuggerStepThrough(),
 GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),
 XmlType(AnonymousType:=True,
         [Namespace]:="http://www.sat.gob.mx/cfd/2")> _
Public Class ComprobanteConceptoCuentaPredial
    ''' <summary>
    ''' Stays Nothing until set; when it is Nothing, XmlSerializer leaves the numero attribute out
    ''' of the output.
    ''' </summary>
    Private numeroField As String

    <XmlAttributeAttribute()> _
    Public Property numero() As String
        Get
            Return Me.numeroField
        End Get
        Set(ByVal value As String)
            Me.numeroField = value
        End Set
    End Property

#Region "Serialize/Deserialize"

    ''' <summary>
    ''' Shared by every instance of this class and built only on first use, so all serialize and
    ''' deserialize calls after the first reuse one serializer instead of building a new one.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' The first caller creates the serializer; later callers get the cached one.
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(ComprobanteConceptoCuentaPredial))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Serialize the object to an XML document contained by a string
    ''' </summary>
    Public Overridable Function Serialize() As String
        ' The XML is written to a memory buffer and then read back as text, so the result is the
        ' whole document, including the XML declaration the serializer writes.
        Dim xmlDoc As StreamReader = Nothing
        Dim xmlStream As MemoryStream = Nothing

        Try
            xmlStream = New MemoryStream
            Serializer.Serialize(xmlStream, Me)
            ' After writing, the stream position is at the end; without rewinding, ReadToEnd would
            ' return an empty string.
            xmlStream.Seek(0, SeekOrigin.Begin)
            xmlDoc = New StreamReader(xmlStream)

            Return xmlDoc.ReadToEnd
        Finally
            ' The reader is disposed before the buffer; both checks allow for a failure that
            ' happened before either was created.
            If xmlDoc IsNot Nothing Then xmlDoc.Dispose()
            If xmlStream IsNot Nothing Then xmlStream.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Deserialize the object from an XML string 
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As Exception) As Boolean

        ' Both out-values are cleared first, so a failed parse leaves obj as Nothing rather than a
        ' stale object from the caller.
        exception = Nothing
        obj = Nothing

        Try
            ' Any exception from the throwing overload, such as malformed XML or a root element
            ' that does not match, is caught and reported through the return value.
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same as the three-argument form, but the caught exception is dropped and only True or False
    ''' is returned.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoCuentaPredial) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Throws on failure; a Nothing string makes the StringReader constructor throw
    ''' ArgumentNullException before any parsing starts.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoCuentaPredial
        Dim xmlDoc As StringReader = Nothing

        Try
            xmlDoc = New StringReader(xml)
            ' The cast matches the serializer's declared type, so it cannot fail for a document
            ' that the serializer accepts.
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(xmlDoc)), ComprobanteConceptoCuentaPredial)
        Finally
            If xmlDoc IsNot Nothing Then xmlDoc.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Serializes current object into a file
    ''' </summary>
    ''' <param name="fileName">File path to save to</param>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean

        ' Only the exception is reset here, because saving has no object to hand back.
        exception = Nothing

        Try
            ' This calls the Sub overload that throws, and catches IO or serialization failures
            ' from it.
            SaveToFile(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' The whole document is serialized into memory before the file is touched, so a serialization
    ''' error leaves any existing file unchanged.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim streamWriter As StreamWriter = Nothing

        Try
            Dim xmlString As String = Serialize()
            Dim xmlFile As FileInfo = New FileInfo(fileName)

            ' CreateText creates the file or truncates an existing one, so earlier content is
            ' replaced rather than appended to.
            streamWriter = xmlFile.CreateText

            ' WriteLine adds a line terminator after the XML, so the file ends with a newline that
            ' the serialized string lacks.
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If streamWriter IsNot Nothing Then streamWriter.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Deserializes a file into an object
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As Exception) As Boolean

        ' Clears the out-values up front, as the string overload does, so a missing or unreadable
        ' file yields Nothing.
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

    ''' <summary>
    ''' Convenience form that discards the exception and reports only success or failure.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoCuentaPredial) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Reads the entire file as text and passes it to Deserialize, so file errors and XML errors
    ''' both surface as exceptions from this one call.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoCuentaPredial
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing

        Try
            ' FileMode.Open requires the file to exist and throws FileNotFoundException when it
            ' does not.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
            file.Close()

            ' Parsing happens after both streams are closed, so the file is no longer held open
            ' while the XML is parsed.
            Return Deserialize(xmlString)
        Finally
            If file IsNot Nothing Then file.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try

    End Function

#End Region

#Region "Clone"
    ''' <summary>
    ''' Clones this object
    ''' </summary>
    Public Overridable Function Clone() As ComprobanteConceptoCuentaPredial
        ' A memberwise copy; because the only field is an immutable string, the clone is fully
        ' independent of the original.
        Return CType(Me.MemberwiseClone(), ComprobanteConceptoCuentaPredial)
    End Function

#End Region
End Class
''' <summary>
''' Describes one part of a line item: quantity, unit, identifier, description, optional unit value
''' and amount, plus a repeated customs-information element.
''' </summary>
<Serializable(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")> _
Public Class ComprobanteConceptoParte
    ''' <summary>
    ''' Serialized as zero or more InformacionAduanera child elements placed directly under this
    ''' element, with no wrapper element; an empty list produces none.
    ''' </summary>
    Private informacionAduaneraField As System.Collections.Generic.List(Of t_InformacionAduanera)

    Private cantidadField As Decimal

    Private unidadField As String

    Private noIdentificacionField As String

    Private descripcionField As String

    Private valorUnitarioField As Decimal

    ''' <summary>
    ''' Paired flag for valorUnitario; XmlSerializer reads it to decide whether to write the
    ''' attribute and sets it when the attribute is read.
    ''' </summary>
    Private valorUnitarioFieldSpecified As Boolean

    Private importeField As Decimal

    Private importeFieldSpecified As Boolean

    ''' <summary>
    ''' Starts with an empty list so callers can Add customs entries without creating the list
    ''' themselves.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.informacionAduaneraField = New System.Collections.Generic.List(Of t_InformacionAduanera)
    End Sub

    <System.Xml.Serialization.XmlElementAttribute("InformacionAduanera")> _
    Public Property InformacionAduanera() As System.Collections.Generic.List(Of t_InformacionAduanera)
        Get
            Return Me.informacionAduaneraField
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of t_InformacionAduanera))
            Me.informacionAduaneraField = value
        End Set
    End Property

    ''' <summary>
    ''' Has no Specified companion, so cantidad is always written, even when it is 0.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property cantidad() As Decimal
        Get
            Return Me.cantidadField
        End Get
        Set(ByVal value As Decimal)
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
    Public Property noIdentificacion() As String
        Get
            Return Me.noIdentificacionField
        End Get
        Set(ByVal value As String)
            Me.noIdentificacionField = value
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
    Public Property valorUnitario() As Decimal
        Get
            Return Me.valorUnitarioField
        End Get
        Set(ByVal value As Decimal)
            Me.valorUnitarioField = value
        End Set
    End Property

    ''' <summary>
    ''' Excluded from the XML itself; setting it False omits valorUnitario entirely. For example,
    ''' valorUnitario = 12.5 with this flag left False produces no valorUnitario attribute.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property valorUnitarioSpecified() As Boolean
        Get
            Return Me.valorUnitarioFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.valorUnitarioFieldSpecified = value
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

    ''' <summary>
    ''' Works the same way for importe: the amount is written only while this flag is True, and
    ''' after deserializing it shows whether the attribute was present.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property importeSpecified() As Boolean
        Get
            Return Me.importeFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.importeFieldSpecified = value
        End Set
    End Property


#Region "Serialize/Deserialize"

    ''' <summary>
    ''' A separate cache from the other classes, because each serializer is bound to the one type
    ''' passed to its constructor.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteConceptoParte))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Serialize the object to an XML document contained by a string
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim xmlDoc As IO.StreamReader = Nothing
        Dim xmlStream As IO.MemoryStream = Nothing

        Try
            xmlStream = New IO.MemoryStream
            Serializer.Serialize(xmlStream, Me)
            ' Rewinds to the start so the reader sees what was just written.
            xmlStream.Seek(0, SeekOrigin.Begin)
            xmlDoc = New IO.StreamReader(xmlStream)

            Return xmlDoc.ReadToEnd
        Finally
            If xmlDoc IsNot Nothing Then xmlDoc.Dispose()
            If xmlStream IsNot Nothing Then xmlStream.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Deserialize the object from an XML string 
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoParte, ByRef exception As Exception) As Boolean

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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoParte) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoParte
        Dim xmlDoc As IO.StringReader = Nothing

        Try
            xmlDoc = New IO.StringReader(xml)
            ' A document whose root element does not match this type makes the serializer throw
            ' InvalidOperationException, which the Boolean overloads turn into False.
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(xmlDoc)), ComprobanteConceptoParte)
        Finally
            If xmlDoc IsNot Nothing Then xmlDoc.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Serializes current object into a file
    ''' </summary>
    ''' <param name="fileName">File path to save to</param>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean

        exception = Nothing

        Try
            SaveToFile(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' As in the other classes, serialization finishes before the target file is created or
    ''' truncated.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim streamWriter As IO.StreamWriter = Nothing

        Try
            Dim xmlString As String = Serialize()
            Dim xmlFile As IO.FileInfo = New IO.FileInfo(fileName)

            streamWriter = xmlFile.CreateText

            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If streamWriter IsNot Nothing Then streamWriter.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Deserializes a file into an object
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoParte, ByRef exception As Exception) As Boolean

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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoParte) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoParte
        Dim file As IO.FileStream = Nothing
        Dim sr As IO.StreamReader = Nothing

        Try
            ' Opened read-only, so a file that is open elsewhere for reading can still be loaded.
            file = New IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New System.IO.StreamReader(file)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
            file.Close()

            Return Deserialize(xmlString)
        Finally
            If file IsNot Nothing Then file.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try

    End Function

#End Region

#Region "Clone"
    ''' <summary>
    ''' Clones this object
    ''' </summary>
    Public Overridable Function Clone() As ComprobanteConceptoParte
        ' Shallow copy: the clone shares the same InformacionAduanera list object, so adding to or
        ' removing from either one's list changes both.
        Return CType(Me.MemberwiseClone(), ComprobanteConceptoParte)
    End Function

#End Region
End Class
''' <summary>
''' Describes the issuer: tax id and name as attributes, a fiscal address, an issued-at location and
''' a list of tax regimes as child elements.
''' </summary>
<Serializable(), _
 DebuggerStepThrough(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")> _
Public Class ComprobanteEmisor

    ''' <summary>
    ''' No XML attribute is applied, so XmlSerializer writes it as a child element named after the
    ''' property, DomicilioFiscal.
    ''' </summary>
    Private domicilioFiscalField As t_UbicacionFiscal

    Private expedidoEnField As t_Ubicacion

    Private regimenFiscalField As System.Collections.Generic.List(Of ComprobanteEmisorRegimenFiscal)

    Private rfcField As String

    Private nombreField As String

    ''' <summary>
    ''' All three members start non-null, so callers can fill the address fields and regime list
    ''' directly after construction.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.regimenFiscalField = New System.Collections.Generic.List(Of ComprobanteEmisorRegimenFiscal)
        ' A non-null ExpedidoEn is written as an element even if none of its values are set;
        ' assign Nothing to leave it out.
        Me.expedidoEnField = New t_Ubicacion()
        Me.domicilioFiscalField = New t_UbicacionFiscal()
    End Sub

    Public Property DomicilioFiscal() As t_UbicacionFiscal
        Get
            Return Me.domicilioFiscalField
        End Get
        Set(ByVal value As t_UbicacionFiscal)
            Me.domicilioFiscalField = value
        End Set
    End Property

    Public Property ExpedidoEn() As t_Ubicacion
        Get
            Return Me.expedidoEnField
        End Get
        Set(ByVal value As t_Ubicacion)
            Me.expedidoEnField = value
        End Set
    End Property

    ''' <summary>
    ''' Each regime becomes its own RegimenFiscal element directly under the issuer, with no wrapper
    ''' element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("RegimenFiscal")> _
    Public Property RegimenFiscal() As System.Collections.Generic.List(Of ComprobanteEmisorRegimenFiscal)
        Get
            Return Me.regimenFiscalField
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of ComprobanteEmisorRegimenFiscal))
            Me.regimenFiscalField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as the rfc attribute; when it is Nothing, the attribute is left out instead of being
    ''' written empty.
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

    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                ' Built for ComprobanteEmisor, so on first use it also takes in the nested address
                ' and regime types.
                sSerializer = New XmlSerializer(GetType(ComprobanteEmisor))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Serialize the object to an XML document contained by a string
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim xmlDoc As StreamReader = Nothing
        Dim xmlStream As MemoryStream = Nothing

        Try
            xmlStream = New MemoryStream
            Serializer.Serialize(xmlStream, Me)
            xmlStream.Seek(0, SeekOrigin.Begin)
            xmlDoc = New StreamReader(xmlStream)

            Return xmlDoc.ReadToEnd
        Finally
            If xmlDoc IsNot Nothing Then xmlDoc.Dispose()
            If xmlStream IsNot Nothing Then xmlStream.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Deserialize the object from an XML string 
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteEmisor) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As ComprobanteEmisor
        Dim xmlDoc As StringReader = Nothing

        Try
            xmlDoc = New StringReader(xml)
            ' The result comes from the XML alone: child elements missing from the text leave
            ' those properties as the parser sets them, not as the constructor did.
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(xmlDoc)), ComprobanteEmisor)
        Finally
            If xmlDoc IsNot Nothing Then xmlDoc.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Serializes current object into a file
    ''' </summary>
    ''' <param name="fileName">File path to save to</param>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean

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
            Dim xmlString As String = Serialize()
            Dim xmlFile As FileInfo = New FileInfo(fileName)

            ' Replaces any existing file at this path with the serialized issuer.
            streamWriter = xmlFile.CreateText

            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If streamWriter IsNot Nothing Then streamWriter.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Deserializes a file into an object
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteEmisor, ByRef exception As Exception) As Boolean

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
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteEmisor
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing

        Try
            ' Throws if the path does not exist or cannot be read; the Boolean overloads report
            ' this as False.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
            file.Close()

            Return Deserialize(xmlString)
        Finally
            If file IsNot Nothing Then file.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try

    End Function

#End Region

#Region "Clone"
    ''' <summary>
    ''' Clones this object
    ''' </summary>
    Public Overridable Function Clone() As ComprobanteEmisor
        ' Shallow copy: the clone shares the address objects and the regime list with the
        ' original, so changing them through one object is seen through the other.
        Return CType(Me.MemberwiseClone(), ComprobanteEmisor)
    End Function

#End Region
End Class

End Namespace
