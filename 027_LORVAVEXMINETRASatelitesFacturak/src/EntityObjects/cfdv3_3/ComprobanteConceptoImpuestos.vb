' Holds the taxes of one line item as two lists, Traslados and Retenciones, and converts the
' object to and from XML text or files. One shared XmlSerializer does all the conversion:
' Serialize writes through an XmlWriter into memory, SaveToFile writes that text to disk, and
' LoadFromFile reads a file's text and passes it to Deserialize. Overloads that take ByRef obj and
' exception turn any thrown error into a False result, while the others let it propagate.
' Overloads without an encoding use UTF-8.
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
Public Class ComprobanteConceptoImpuestos
    
    Private trasladosField As System.Collections.Generic.List(Of ComprobanteConceptoImpuestosTraslado)
    
    Private retencionesField As System.Collections.Generic.List(Of ComprobanteConceptoImpuestosRetencion)
    
    Public Sub New()
        MyBase.New
        ' Both lists start empty, not Nothing, so callers can Add items right after construction;
        ' a getter returns Nothing only if a caller has assigned Nothing through the setter.
        Me.retencionesField = New System.Collections.Generic.List(Of ComprobanteConceptoImpuestosRetencion)
        Me.trasladosField = New System.Collections.Generic.List(Of ComprobanteConceptoImpuestosTraslado)
    End Sub
    
    ''' <summary>
    ''' Order 0 and 1 put the Traslados wrapper before Retenciones in the output, and each item is
    ''' written as a Traslado child; a list set to Nothing is left out of the XML.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Traslado", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute(Order:=0)>  _
    Public Property Traslados() As System.Collections.Generic.List(Of ComprobanteConceptoImpuestosTraslado)
        Get
            Return Me.trasladosField
        End Get
        Set
            Me.trasladosField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each item becomes a Retencion child whose attributes are written by this class's serializer,
    ''' so the item's own Serialize method does not run.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Retencion", IsNullable:=false),  _
     System.Xml.Serialization.XmlArrayAttribute(Order:=1)>  _
    Public Property Retenciones() As System.Collections.Generic.List(Of ComprobanteConceptoImpuestosRetencion)
        Get
            Return Me.retencionesField
        End Get
        Set
            Me.retencionesField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Created on the first read of Serializer and reused by every later call, since building an
    ''' XmlSerializer is costly.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteConceptoImpuestos))
            End If
            Return sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' The same encoding goes to the XmlWriter and the StreamReader so the bytes in memory decode
    ''' back to the same text; the declaration in the result names that encoding.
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
            ' The serializer leaves the stream at its end, so it is rewound before ReadToEnd.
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
    ''' Returns False instead of throwing, for example on malformed XML; obj is then Nothing and
    ''' exception holds the error.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoImpuestos, ByRef exception As System.Exception) As Boolean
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
    
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoImpuestos) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' Throws on malformed XML or on a root element that does not match this type; a Nothing string
    ''' fails in the StringReader constructor.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoImpuestos
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(XmlReader.Create(sr)),ComprobanteConceptoImpuestos)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
    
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
    ''' Serialize runs before the file is opened, so a serialization error leaves an existing file
    ''' untouched. Once opened, the file is overwritten and ends with the line break that WriteLine
    ''' adds.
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
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As ComprobanteConceptoImpuestos, ByRef exception As System.Exception) As Boolean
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
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoImpuestos, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoImpuestos) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoImpuestos
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' FileMode.Open throws when the file is missing. The text is read and both streams are closed
    ''' before parsing, and a byte order mark in the file takes precedence over the given encoding.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As ComprobanteConceptoImpuestos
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
