' Represents one retention entry of a line item as five XML attributes and gives it the same XML
' text and file round trip as ComprobanteConceptoImpuestos. A shared XmlSerializer does the work:
' Serialize writes into memory, SaveToFile writes that text to disk, and LoadFromFile reads text
' back through Deserialize. When an instance sits in a parent's Retenciones list, the parent's
' serializer writes these attributes and none of the methods here run. Overloads with ByRef obj
' and exception return False instead of throwing, and those without an encoding use UTF-8.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3_3
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.sat.gob.mx/cfd/3")>  _
Public Class ComprobanteConceptoImpuestosRetencion
    
    ''' <summary>
    ''' XmlSerializer writes Decimal values with a period whatever the culture and keeps their
    ''' scale, so a Base of 1000.00 becomes Base="1000.00" while 1000 becomes "1000".
    ''' </summary>
    Private baseField As Decimal
    
    ''' <summary>
    ''' Left as Nothing, this attribute is omitted from the XML, while the Decimal attributes are
    ''' always written, as 0 when never set.
    ''' </summary>
    Private impuestoField As String
    
    Private tipoFactorField As c_TipoFactor
    
    ''' <summary>
    ''' Stored as given; nothing in this class relates TasaOCuota to Base or Importe, so keeping
    ''' them consistent is up to the caller.
    ''' </summary>
    Private tasaOCuotaField As Decimal
    
    Private importeField As Decimal
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Base() As Decimal
        Get
            Return Me.baseField
        End Get
        Set
            Me.baseField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Impuesto() As String
        Get
            Return Me.impuestoField
        End Get
        Set
            Me.impuestoField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property TipoFactor() As c_TipoFactor
        Get
            Return Me.tipoFactorField
        End Get
        Set
            Me.tipoFactorField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property TasaOCuota() As Decimal
        Get
            Return Me.tasaOCuotaField
        End Get
        Set
            Me.tasaOCuotaField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Importe() As Decimal
        Get
            Return Me.importeField
        End Get
        Set
            Me.importeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Shared by all instances, created on the first read of Serializer and reused afterwards.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteConceptoImpuestosRetencion))
            End If
            Return sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' Produces a standalone document for this entry alone, with a declaration naming the given
    ''' encoding; the StreamReader uses that same encoding so the bytes decode back to the written
    ''' text.
    ''' </summary>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim ms As System.IO.MemoryStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            ms = New System.IO.MemoryStream()
            Dim xws = New XmlWriterSettings() With {
             .Encoding = encoding
            }
            Dim xw As XmlWriter = XmlWriter.Create(ms, xws)
            Serializer.Serialize(xw, Me)
            ' Rewinds past what the serializer wrote so ReadToEnd starts at the first byte.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            sr = New System.IO.StreamReader(ms, encoding)
            Return sr.ReadToEnd
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
            If (Not (ms) Is Nothing) Then
                ms.Dispose
            End If
        End Try
    End Function
    
    Public Overridable Function Serialize() As String
        Return Serialize(Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' obj and exception are cleared first, so after a False result obj is Nothing and exception
    ''' holds what Deserialize(xml) threw.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoImpuestosRetencion, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' Discards the exception and reports only success or failure.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoImpuestosRetencion) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' Throws on malformed XML, on a root element this type does not match, or on a Nothing string,
    ''' which the StringReader constructor rejects.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoImpuestosRetencion
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(XmlReader.Create(sr)),ComprobanteConceptoImpuestosRetencion)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Any error from serializing, opening or writing is caught and handed back through exception
    ''' with a False result.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function
    
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    
    ''' <summary>
    ''' Serializing first means an error there never creates or truncates the file. The StreamWriter
    ''' then overwrites any existing file in the same encoding the declaration names and adds a
    ''' final line break.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Dim xml As String = Serialize(encoding)
        Try
            sw = New System.IO.StreamWriter(fileName, false, encoding)
            sw.WriteLine(xml)
            sw.Close
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose
            End If
        End Try
    End Sub
    
    ''' <summary>
    ''' On failure obj stays Nothing, whether the file was missing, unreadable or held invalid XML.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As ComprobanteConceptoImpuestosRetencion, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoImpuestosRetencion, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoImpuestosRetencion) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoImpuestosRetencion
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' A missing file throws from FileMode.Open. The text is read in full and the streams are
    ''' closed before Deserialize parses it, and a byte order mark in the file overrides the given
    ''' encoding.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As ComprobanteConceptoImpuestosRetencion
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New System.IO.StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            fs.Close
            Return Deserialize(xml)
        Finally
            If (Not (fs) Is Nothing) Then
                fs.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
End Class
End Namespace
