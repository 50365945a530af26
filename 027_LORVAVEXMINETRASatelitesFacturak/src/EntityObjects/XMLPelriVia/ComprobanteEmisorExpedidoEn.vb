' Gives the pais XML attribute an object form and converts it to and from XML text and files.
' Serialize and SaveToFile write the instance out, while Deserialize and LoadFromFile read text or
' a file back into a new instance. Every path goes through one shared XmlSerializer, which is
' built on first use and then reused. The Boolean overloads wrap the throwing ones, so callers can
' test the result and read the failure instead of catching it.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Namespace EntityObjects.XMLPelriVia
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
    Public Class ComprobanteEmisorExpedidoEn
        
        ''' <summary>
        ''' Backing store for pais. While it is Nothing, XmlSerializer writes no pais attribute at
        ''' all.
        ''' </summary>
        Private paisField As String
        
        ''' <summary>
        ''' Cached serializer for this type, shared by all instances and filled only through the
        ''' Serializer property.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property pais() As String
            Get
                Return Me.paisField
            End Get
            Set
                Me.paisField = value
            End Set
        End Property
        
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                ' Built on the first call only, because constructing an XmlSerializer is costly.
                ' Every later call returns the same object.
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteEmisorExpedidoEn))
                End If
                Return sSerializer
            End Get
        End Property
        
        ''' <summary>
        ''' Serializes into a MemoryStream, then reads the bytes back as a string, so the result
        ''' includes the XML declaration and the root element.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim xml As String
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ms = New System.IO.MemoryStream
                Serializer.Serialize(ms, Me)
                ' The stream position sits at the end after writing. Without rewinding, ReadToEnd
                ' would return an empty string.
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
        ''' Clears both ByRef outputs first, so a failure leaves obj as Nothing and exception
        ''' holding the cause. Any exception from parsing, including a Nothing xml, turns into
        ''' False.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteEmisorExpedidoEn, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = ComprobanteEmisorExpedidoEn.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function
        
        ''' <summary>
        ''' Same as the three-argument form, but the caller gets no exception details.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteEmisorExpedidoEn) As Boolean
            Dim exception As System.Exception = Nothing
            Return ComprobanteEmisorExpedidoEn.Deserialize(xml, obj, exception)
        End Function
        
        ''' <summary>
        ''' Throws on malformed XML or on content that does not match this type. Callers who want a
        ''' Boolean result use the overloads above.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteEmisorExpedidoEn
            Dim sr As System.IO.StringReader = Nothing
            Try
                sr = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), ComprobanteEmisorExpedidoEn)
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function
        
        ''' <summary>
        ''' Catches any error from the writing overload and reports it through exception, returning
        ''' False.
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
        
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim xmlstring As String
            Dim sw As System.IO.StreamWriter = Nothing
            Try
                xmlstring = Me.Serialize
                Dim fi As System.IO.FileInfo = New System.IO.FileInfo(fileName)
                ' CreateText creates the file or overwrites an existing one. WriteLine then adds a
                ' line break after the XML.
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
        ''' Mirrors the Deserialize wrapper, so a missing or unreadable file gives False with the
        ''' cause in exception.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteEmisorExpedidoEn, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = ComprobanteEmisorExpedidoEn.LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function
        
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteEmisorExpedidoEn) As Boolean
            Dim exception As System.Exception = Nothing
            Return ComprobanteEmisorExpedidoEn.LoadFromFile(fileName, obj, exception)
        End Function
        
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteEmisorExpedidoEn
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                ' FileMode.Open requires the file to exist already, and read-only access is enough
                ' because the text is only read.
                fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New System.IO.StreamReader(fs)
                Dim xmlstring As String = sr.ReadToEnd
                sr.Close()
                fs.Close()
                Return ComprobanteEmisorExpedidoEn.Deserialize(xmlstring)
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
        ''' MemberwiseClone copies the single string field, which gives an independent copy for this
        ''' type.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteEmisorExpedidoEn
            Return CType(Me.MemberwiseClone, ComprobanteEmisorExpedidoEn)
        End Function
    End Class
End Namespace
