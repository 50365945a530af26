Namespace EntityObjects.cfdv3

<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"),  _
 Global.System.SerializableAttribute(),  _
 Global.System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.sat.gob.mx/cfd/3"),  _
 Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class ComprobanteAddenda
    Implements Global.System.ComponentModel.INotifyPropertyChanged
    
    Private anyField As Global.System.Collections.Generic.List(Of Global.System.Xml.XmlElement)
    
    Private Shared sSerializer As Global.System.Xml.Serialization.XmlSerializer
    
    <Global.System.Xml.Serialization.XmlAnyElementAttribute()>  _
    Public Property Any() As Global.System.Collections.Generic.List(Of Global.System.Xml.XmlElement)
        Get
            If (Me.anyField Is Nothing) Then
                Me.anyField = New Global.System.Collections.Generic.List(Of Global.System.Xml.XmlElement)
            End If
            Return Me.anyField
        End Get
        Set
            If (Me.anyField Is Nothing) Then
                Me.anyField = value
                Me.OnPropertyChanged("Any")
            Else
                If (Me.anyField.Equals(value) = false) Then
                    Me.anyField = value
                    Me.OnPropertyChanged("Any")
                End If
            End If
        End Set
    End Property
    
    Private Overloads Shared ReadOnly Property Serializer() As Global.System.Xml.Serialization.XmlSerializer
        Get
            If (ComprobanteAddenda.sSerializer Is Nothing) Then
                ComprobanteAddenda.sSerializer = New Global.System.Xml.Serialization.XmlSerializer(GetType(ComprobanteAddenda))
            End If
            Return ComprobanteAddenda.sSerializer
        End Get
    End Property
    
    Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Public Overridable Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(info))
    End Sub
    
    Public Overridable Function Serialize() As String
        Dim streamReader As Global.System.IO.StreamReader = Nothing
        Dim memoryStream As Global.System.IO.MemoryStream = Nothing
        Try 
            memoryStream = New Global.System.IO.MemoryStream
            ComprobanteAddenda.Serializer.Serialize(memoryStream, Me)
            memoryStream.Seek(0, Global.System.IO.SeekOrigin.Begin)
            streamReader = New Global.System.IO.StreamReader(memoryStream)
            Return streamReader.ReadToEnd
        Finally
            If (Not (streamReader) Is Nothing) Then
                streamReader.Dispose
            End If
            If (Not (memoryStream) Is Nothing) Then
                memoryStream.Dispose
            End If
        End Try
    End Function
    
    Public Overloads Shared Function Deserialize(ByVal xml As String, <Global.System.Runtime.InteropServices.Out()> ByRef obj As ComprobanteAddenda, <Global.System.Runtime.InteropServices.Out()> ByRef exception As Global.System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try 
            obj = ComprobanteAddenda.Deserialize(xml)
            Return true
        Catch ex As Global.System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Overloads Shared Function Deserialize(ByVal xml As String, <Global.System.Runtime.InteropServices.Out()> ByRef obj As ComprobanteAddenda) As Boolean
        Dim exception As Global.System.Exception = Nothing
        Return ComprobanteAddenda.Deserialize(xml, obj, exception)
    End Function
    
    Public Overloads Shared Function Deserialize(ByVal xml As String) As ComprobanteAddenda
        Dim stringReader As Global.System.IO.StringReader = Nothing
        Try 
            stringReader = New Global.System.IO.StringReader(xml)
            Return CType(ComprobanteAddenda.Serializer.Deserialize(Global.System.Xml.XmlReader.Create(stringReader)),ComprobanteAddenda)
        Finally
            If (Not (stringReader) Is Nothing) Then
                stringReader.Dispose
            End If
        End Try
    End Function
    
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, <Global.System.Runtime.InteropServices.Out()> ByRef exception As Global.System.Exception) As Boolean
        exception = Nothing
        Try 
            Me.SaveToFile(fileName)
            Return true
        Catch e As Global.System.Exception
            exception = e
            Return false
        End Try
    End Function
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        Dim streamWriter As Global.System.IO.StreamWriter = Nothing
        Try 
            Dim xmlString As String = Me.Serialize
            Dim fileInfo As Global.System.IO.FileInfo = New Global.System.IO.FileInfo(fileName)
            streamWriter = fileInfo.CreateText
            streamWriter.WriteLine(xmlString)
            streamWriter.Close
        Finally
            If (Not (streamWriter) Is Nothing) Then
                streamWriter.Dispose
            End If
        End Try
    End Sub
    
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, <Global.System.Runtime.InteropServices.Out()> ByRef obj As ComprobanteAddenda, <Global.System.Runtime.InteropServices.Out()> ByRef exception As Global.System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try 
            obj = ComprobanteAddenda.LoadFromFile(fileName)
            Return true
        Catch ex As Global.System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, <Global.System.Runtime.InteropServices.Out()> ByRef obj As ComprobanteAddenda) As Boolean
        Dim exception As Global.System.Exception = Nothing
        Return ComprobanteAddenda.LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteAddenda
        Dim fileStream As Global.System.IO.FileStream = Nothing
        Dim streamReader As Global.System.IO.StreamReader = Nothing
        Try 
            fileStream = New Global.System.IO.FileStream(fileName, Global.System.IO.FileMode.Open, Global.System.IO.FileAccess.Read)
            streamReader = New Global.System.IO.StreamReader(fileStream)
            Dim xml As String = streamReader.ReadToEnd
            streamReader.Close
            fileStream.Close
            Return ComprobanteAddenda.Deserialize(xml)
        Finally
            If (Not (fileStream) Is Nothing) Then
                fileStream.Dispose
            End If
            If (Not (streamReader) Is Nothing) Then
                streamReader.Dispose
            End If
        End Try
    End Function
    
    Public Overridable Function Clone() As ComprobanteAddenda
        Return CType(Me.MemberwiseClone,ComprobanteAddenda)
    End Function
End Class

<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"),  _
 Global.System.SerializableAttribute(),  _
 Global.System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.sat.gob.mx/cfd/3"),  _
 Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class ComprobanteComplemento
    Implements Global.System.ComponentModel.INotifyPropertyChanged
    
    Private anyField As Global.System.Collections.Generic.List(Of Global.System.Xml.XmlElement)
    
    Private Shared sSerializer As Global.System.Xml.Serialization.XmlSerializer
    
    <Global.System.Xml.Serialization.XmlAnyElementAttribute()>  _
    Public Property Any() As Global.System.Collections.Generic.List(Of Global.System.Xml.XmlElement)
        Get
            If (Me.anyField Is Nothing) Then
                Me.anyField = New Global.System.Collections.Generic.List(Of Global.System.Xml.XmlElement)
            End If
            Return Me.anyField
        End Get
        Set
            If (Me.anyField Is Nothing) Then
                Me.anyField = value
                Me.OnPropertyChanged("Any")
            Else
                If (Me.anyField.Equals(value) = false) Then
                    Me.anyField = value
                    Me.OnPropertyChanged("Any")
                End If
            End If
        End Set
    End Property
    
    Private Overloads Shared ReadOnly Property Serializer() As Global.System.Xml.Serialization.XmlSerializer
        Get
            If (ComprobanteComplemento.sSerializer Is Nothing) Then
                ComprobanteComplemento.sSerializer = New Global.System.Xml.Serialization.XmlSerializer(GetType(ComprobanteComplemento))
            End If
            Return ComprobanteComplemento.sSerializer
        End Get
    End Property
    
    Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Public Overridable Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(info))
    End Sub
    
    Public Overridable Function Serialize() As String
        Dim streamReader As Global.System.IO.StreamReader = Nothing
        Dim memoryStream As Global.System.IO.MemoryStream = Nothing
        Try 
            memoryStream = New Global.System.IO.MemoryStream
            ComprobanteComplemento.Serializer.Serialize(memoryStream, Me)
            memoryStream.Seek(0, Global.System.IO.SeekOrigin.Begin)
            streamReader = New Global.System.IO.StreamReader(memoryStream)
            Return streamReader.ReadToEnd
        Finally
            If (Not (streamReader) Is Nothing) Then
                streamReader.Dispose
            End If
            If (Not (memoryStream) Is Nothing) Then
                memoryStream.Dispose
            End If
        End Try
    End Function
    
    Public Overloads Shared Function Deserialize(ByVal xml As String, <Global.System.Runtime.InteropServices.Out()> ByRef obj As ComprobanteComplemento, <Global.System.Runtime.InteropServices.Out()> ByRef exception As Global.System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try 
            obj = ComprobanteComplemento.Deserialize(xml)
            Return true
        Catch ex As Global.System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Overloads Shared Function Deserialize(ByVal xml As String, <Global.System.Runtime.InteropServices.Out()> ByRef obj As ComprobanteComplemento) As Boolean
        Dim exception As Global.System.Exception = Nothing
        Return ComprobanteComplemento.Deserialize(xml, obj, exception)
    End Function
    
    Public Overloads Shared Function Deserialize(ByVal xml As String) As ComprobanteComplemento
        Dim stringReader As Global.System.IO.StringReader = Nothing
        Try 
            stringReader = New Global.System.IO.StringReader(xml)
            Return CType(ComprobanteComplemento.Serializer.Deserialize(Global.System.Xml.XmlReader.Create(stringReader)),ComprobanteComplemento)
        Finally
            If (Not (stringReader) Is Nothing) Then
                stringReader.Dispose
            End If
        End Try
    End Function
    
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, <Global.System.Runtime.InteropServices.Out()> ByRef exception As Global.System.Exception) As Boolean
        exception = Nothing
        Try 
            Me.SaveToFile(fileName)
            Return true
        Catch e As Global.System.Exception
            exception = e
            Return false
        End Try
    End Function
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        Dim streamWriter As Global.System.IO.StreamWriter = Nothing
        Try 
            Dim xmlString As String = Me.Serialize
            Dim fileInfo As Global.System.IO.FileInfo = New Global.System.IO.FileInfo(fileName)
            streamWriter = fileInfo.CreateText
            streamWriter.WriteLine(xmlString)
            streamWriter.Close
        Finally
            If (Not (streamWriter) Is Nothing) Then
                streamWriter.Dispose
            End If
        End Try
    End Sub
    
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, <Global.System.Runtime.InteropServices.Out()> ByRef obj As ComprobanteComplemento, <Global.System.Runtime.InteropServices.Out()> ByRef exception As Global.System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try 
            obj = ComprobanteComplemento.LoadFromFile(fileName)
            Return true
        Catch ex As Global.System.Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, <Global.System.Runtime.InteropServices.Out()> ByRef obj As ComprobanteComplemento) As Boolean
        Dim exception As Global.System.Exception = Nothing
        Return ComprobanteComplemento.LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteComplemento
        Dim fileStream As Global.System.IO.FileStream = Nothing
        Dim streamReader As Global.System.IO.StreamReader = Nothing
        Try 
            fileStream = New Global.System.IO.FileStream(fileName, Global.System.IO.FileMode.Open, Global.System.IO.FileAccess.Read)
            streamReader = New Global.System.IO.StreamReader(fileStream)
            Dim xml As String = streamReader.ReadToEnd
            streamReader.Close
            fileStream.Close
            Return ComprobanteComplemento.Deserialize(xml)
        Finally
            If (Not (fileStream) Is Nothing) Then
                fileStream.Dispose
            End If
            If (Not (streamReader) Is Nothing) Then
                streamReader.Dispose
            End If
        End Try
    End Function
    
    Public Overridable Function Clone() As ComprobanteComplemento
        Return CType(Me.MemberwiseClone,ComprobanteComplemento)
    End Function
End Class

End Namespace
