' Holds one entry of two XML attributes, impuesto and importe, and converts it to and from XML
' text and files. Each setter stores a new value only when Equals reports a difference, and then
' raises PropertyChanged, so listeners are told only about real changes. All text conversion goes
' through one XmlSerializer shared by the class. SaveToFile serializes before writing, and
' LoadFromFile reads the whole file before handing the text to Deserialize. The throwing methods
' have Boolean wrappers that catch any exception, return False and pass the exception back by
' reference.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.ComponentModel

Namespace EntityObjects.cfdv3
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.sat.gob.mx/cfd/3")> _
    Public Class ComprobanteImpuestosRetencion
        Implements System.ComponentModel.INotifyPropertyChanged
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property impuesto() As ComprobanteImpuestosRetencionImpuesto
            Get
                Return Me.impuestoField
            End Get
            Set(value As ComprobanteImpuestosRetencionImpuesto)
                ' Comparing first means that assigning the value already held does nothing: the
                ' field is not rewritten and no PropertyChanged is raised.
                If Not Me.impuestoField.Equals(value) Then
                    Me.impuestoField = value
                    Me.OnPropertyChanged(p.a(917094478))
                End If
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property importe() As Decimal
            Get
                Return Me.importeField
            End Get
            Set(value As Decimal)
                ' Decimal.Equals compares numeric value and ignores scale. With importe at 1.0,
                ' assigning 1.00 counts as equal, so the field keeps 1.0 and no event is raised.
                If Not Me.importeField.Equals(value) Then
                    Me.importeField = value
                    Me.OnPropertyChanged(p.a(917052386))
                End If
            End Set
        End Property
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
        ''' <summary>
        ''' Shared by every instance. It is built on the first Serialize or Deserialize call and
        ''' reused afterwards, because constructing an XmlSerializer for a type is costly.
        ''' </summary>
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteImpuestosRetencion))
                End If
                Return sSerializer
            End Get
        End Property
        '
        ' --- INotifyPropertyChanged
        '
        Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        'Se usa para notificar cambios en las propiedades del obejeto
        Public Overridable Sub OnPropertyChanged(info As String)
            ' With no subscribers, RaiseEvent does nothing. Each setter passes its own fixed name
            ' argument.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
        End Sub
        Public Overridable Function Serialize() As String
            Dim xmlReader As StreamReader = Nothing
            Dim memoryStream As MemoryStream = Nothing

            Try
                memoryStream = New MemoryStream()
                Serializer.Serialize(memoryStream, Me)
                ' After writing, the serializer leaves the stream position at the end. Rewinding
                ' to 0 is required, or ReadToEnd would return an empty string.
                memoryStream.Seek(0, SeekOrigin.Begin)
                xmlReader = New StreamReader(memoryStream)
                Return xmlReader.ReadToEnd()
            Finally
                If (Not (xmlReader) Is Nothing) Then
                    xmlReader.Dispose()
                End If
                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose()
                End If
            End Try
        End Function
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As Exception) As Boolean
            ' Both outputs are reset before the attempt. On failure the caller gets obj as Nothing
            ' together with the caught exception; on success exception stays Nothing.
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
            ' Passing Nothing to the ByRef exception parameter discards the error, so this
            ' overload reports only success or failure.
            Return Deserialize(xml, obj, Nothing)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosRetencion
            Dim xmlReader As StringReader = Nothing

            Try
                ' If xml is Nothing, the StringReader constructor throws ArgumentNullException. If
                ' the XML is malformed or the root element does not match this type,
                ' XmlSerializer.Deserialize throws InvalidOperationException.
                xmlReader = New StringReader(xml)
                Return _
                    CType(Serializer.Deserialize(System.Xml.XmlReader.Create(CType(xmlReader, TextReader))), ComprobanteImpuestosRetencion
                        )
            Finally
                If (Not (xmlReader) Is Nothing) Then
                    xmlReader.Dispose()
                End If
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

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As StreamWriter = Nothing
            Try
                ' Serializing before the file is opened means a serialization error leaves any
                ' existing file untouched.
                Dim xmlString As String = Serialize()
                Dim xmlFile As New FileInfo(fileName)
                ' CreateText creates the file or overwrites an existing one and writes UTF-8.
                ' WriteLine adds a line break after the XML text.
                streamWriter = xmlFile.CreateText()
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose()
                End If
            End Try
        End Sub
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As Exception) As Boolean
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

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosRetencion) As Boolean
            Return LoadFromFile(fileName, obj, Nothing)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestosRetencion
            Dim file As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                ' FileMode.Open requires the file to exist. A missing file throws
                ' FileNotFoundException, which the Boolean overloads turn into a False result.
                file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(file)
                Dim xmlString As String = sr.ReadToEnd()
                ' Closing the reader and the file before parsing releases the file before
                ' Deserialize runs.
                sr.Close()
                file.Close()

                Return Deserialize(xmlString)
            Finally
                If (Not (file) Is Nothing) Then
                    file.Dispose()
                End If
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function

        Public Overridable Function Clone() As ComprobanteImpuestosRetencion
            ' MemberwiseClone copies fields shallowly, including the PropertyChanged delegate.
            ' Handlers attached to the original are therefore also called when the clone's
            ' properties change.
            Return CType(MemberwiseClone(), ComprobanteImpuestosRetencion)
        End Function

        Private impuestoField As ComprobanteImpuestosRetencionImpuesto

        Private importeField As Decimal

    End Class
End Namespace
