' Holds rfc and nombre as XML attributes plus a Domicilio child element of type t_Ubicacion, and
' converts the object to and from XML text or a file through one XmlSerializer shared by the
' class. Serialize produces the text that SaveToFile writes, and LoadFromFile reads a whole file
' and passes its text to Deserialize. Each operation has a throwing form and Boolean forms that
' catch any exception and return it through a ByRef parameter instead.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv2
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.6387"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")> _
    Public Class ComprobanteReceptor

        ''' <summary>
        ''' Starts as an empty t_Ubicacion, so a new object always has a Domicilio to fill and
        ''' serializes that element. XmlSerializer builds objects through the constructor, so on
        ''' load this empty instance remains when the XML has no Domicilio element.
        ''' </summary>
        Private domicilioField As t_Ubicacion = New t_Ubicacion

        ''' <summary>
        ''' Order 0 places Domicilio first among the class's child elements; setting the property to
        ''' Nothing drops the element from the output.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
        Public Property Domicilio() As t_Ubicacion
            Get
                Return Me.domicilioField
            End Get
            Set(ByVal value As t_Ubicacion)
                Me.domicilioField = value
            End Set
        End Property

        ''' <summary>
        ''' String attributes are left out of the XML when Nothing, and they come back as Nothing
        ''' when the attribute is absent.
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

        Private rfcField As String

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property nombre() As String
            Get
                Return Me.nombreField
            End Get
            Set(ByVal value As String)
                Me.nombreField = value
            End Set
        End Property

        Private nombreField As String

#Region "serialization"
        Private Shared sSerializer As XmlSerializer

        ''' <summary>
        ''' Created on first use and kept for every later Serialize and Deserialize call, since
        ''' building an XmlSerializer is costly.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteReceptor))
                End If
                Return sSerializer
            End Get
        End Property

        Public Overridable Function Serialize() As String
            Dim xml As String
            Dim reader As StreamReader = Nothing
            Dim stream As MemoryStream = Nothing
            Try
                stream = New MemoryStream
                Serializer.Serialize(stream, Me)
                ' After serializing, the position is at the end of the stream; rewinding is needed
                ' or ReadToEnd would return an empty string.
                stream.Seek(0L, SeekOrigin.Begin)
                reader = New StreamReader(stream)
                xml = reader.ReadToEnd
            Finally
                ' The reader's Dispose already closes the underlying stream, so the stream's own
                ' Dispose afterwards has no further effect.
                If reader IsNot Nothing Then reader.Dispose()
                If stream IsNot Nothing Then stream.Dispose()
            End Try
            Return xml
        End Function

        ''' <summary>
        ''' Resets obj and exception first so that a failed call leaves obj as Nothing and exception
        ''' set; the function-name assignment returns True on success.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteReceptor, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Deserialize = True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteReceptor) As Boolean
            ' The Nothing passed for exception discards the caught error, leaving the caller only
            ' the Boolean result.
            Return Deserialize(xml, obj, Nothing)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteReceptor
            Dim stream As StringReader = Nothing
            Try
                stream = New StringReader(xml)

                ' Throws if xml is Nothing, not well-formed, or its root element does not match
                ' this type's mapping.
                Return CType(Serializer.Deserialize(XmlReader.Create(stream)), ComprobanteReceptor)
            Finally
                If stream IsNot Nothing Then stream.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Returns False instead of throwing; exception is cleared first so a value the caller
        ''' passed in never survives a successful save.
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

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As StreamWriter = Nothing
            Try
                Dim xmlString As String = Serialize()
                Dim fileInfo As FileInfo = New FileInfo(fileName)
                ' CreateText creates the file or overwrites any existing one, and WriteLine
                ' appends a line break after the XML.
                streamWriter = fileInfo.CreateText()
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If streamWriter IsNot Nothing Then streamWriter.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' obj and exception are reset before loading, so on failure obj is Nothing and exception
        ''' carries the error.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteReceptor, ByRef exception As Exception) As Boolean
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

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteReceptor) As Boolean
            Return LoadFromFile(fileName, obj, Nothing)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteReceptor
            Dim file As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                ' FileMode.Open throws if the file is missing; the text is read completely and
                ' both streams are closed before Deserialize parses it.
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
    End Class
End Namespace
