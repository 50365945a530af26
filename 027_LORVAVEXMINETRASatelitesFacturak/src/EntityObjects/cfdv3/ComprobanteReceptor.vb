' Holds a party's address element (Domicilio) and two XML attributes, rfc and nombre, and converts
' the object to and from XML text and files. Domicilio is created on demand by its getter, so
' readers and the serializer always get an object. The string setters check for Nothing before
' calling Equals, so they can compare safely. Change notification, the class-wide XmlSerializer,
' and the Serialize, Deserialize, SaveToFile and LoadFromFile chain work as in the other entity
' classes: the file methods call the string methods, and the Boolean overloads catch any exception
' and return it by reference.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.ComponentModel
Namespace EntityObjects.cfdv3
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"), _
System.SerializableAttribute(), _
System.Diagnostics.DebuggerStepThroughAttribute(), _
System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.sat.gob.mx/cfd/3")> _
Public Class ComprobanteReceptor
        Implements System.ComponentModel.INotifyPropertyChanged

        '''<remarks/>
        Public Property Domicilio() As t_Ubicacion
            Get
                ' Lazily creates an empty t_Ubicacion, so the getter never returns Nothing. This
                ' creation does not raise PropertyChanged, and it means serialization, which reads
                ' through this getter, always finds an address object to write.
                If (Me.domicilioField Is Nothing) Then
                    Me.domicilioField = New t_Ubicacion()
                End If
                Return Me.domicilioField
            End Get
            Set(value As t_Ubicacion)
                ' The null check avoids calling Equals on Nothing. While the field is empty, any
                ' assignment is stored and announced, even an assignment of Nothing.
                If (Not (Me.domicilioField) Is Nothing) Then
                    If Not Me.domicilioField.Equals(value) Then
                        Me.domicilioField = value
                        Me.OnPropertyChanged(p.a(917033878))
                    End If
                Else
                    Me.domicilioField = value
                    Me.OnPropertyChanged(p.a(917033878))
                End If
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property rfc() As String
            Get
                Return Me.rfcField
            End Get
            Set(value As String)
                ' When the field already holds a string, String.Equals compares ordinally and
                ' case-sensitively. Changing "abc" to "ABC" stores the new value and raises the
                ' event, and assigning Nothing makes Equals return False, so the field is cleared
                ' and listeners are told.
                If (Not (Me.rfcField) Is Nothing) Then
                    If Not Me.rfcField.Equals(value) Then
                        Me.rfcField = value
                        Me.OnPropertyChanged(p.a(917075038))
                    End If
                Else
                    ' On the first assignment the field is Nothing, so the event is raised
                    ' whatever the value, including when Nothing is assigned again.
                    Me.rfcField = value
                    Me.OnPropertyChanged(p.a(917075038))
                End If
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property nombre() As String
            Get
                Return Me.nombreField
            End Get
            Set(value As String)
                If (Not (Me.nombreField) Is Nothing) Then
                    ' Same rule as rfc. A value differing only by a trailing space, such as "x"
                    ' versus "x ", counts as a change and is announced.
                    If Not Me.nombreField.Equals(value) Then
                        Me.nombreField = value
                        Me.OnPropertyChanged(p.a(917075006))
                    End If
                Else
                    Me.nombreField = value
                    Me.OnPropertyChanged(p.a(917075006))
                End If
            End Set
        End Property
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    ' Built on the first call from any instance and then reused by every later
                    ' Serialize and Deserialize call.
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteReceptor))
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
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
        End Sub
        Public Overridable Function Serialize() As String
            Dim xmlReader As StreamReader = Nothing
            Dim memoryStream As MemoryStream = Nothing

            Try
                memoryStream = New MemoryStream()
                Serializer.Serialize(memoryStream, Me)
                ' Rewinding is required because the serializer leaves the position at the end;
                ' otherwise ReadToEnd would return an empty string.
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

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteReceptor, ByRef exception As Exception) As Boolean
            exception = Nothing
            ' Resetting both outputs first means a failed parse leaves obj as Nothing and
            ' exception set, while success leaves exception as Nothing.
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True

            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteReceptor) As Boolean
            ' The literal Nothing passed ByRef discards any exception, so this overload reports
            ' only True or False.
            Return Deserialize(xml, obj, Nothing)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteReceptor
            Dim xmlReader As StringReader = Nothing

            Try
                ' A Nothing xml makes StringReader throw ArgumentNullException. Malformed XML or a
                ' different root element makes the serializer throw InvalidOperationException.
                xmlReader = New StringReader(xml)
                Return _
                    CType(Serializer.Deserialize(System.Xml.XmlReader.Create(CType(xmlReader, TextReader))), ComprobanteReceptor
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
                ' The XML is produced first, so a serialization failure never truncates an
                ' existing file.
                Dim xmlString As String = Serialize()
                Dim xmlFile As New FileInfo(fileName)
                ' CreateText creates or overwrites the file as UTF-8, and WriteLine leaves a line
                ' break after the XML.
                streamWriter = xmlFile.CreateText()
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose()
                End If
            End Try
        End Sub
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteReceptor, ByRef exception As Exception) As Boolean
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

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteReceptor) As Boolean
            Return LoadFromFile(fileName, obj, Nothing)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteReceptor
            Dim file As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                ' FileMode.Open throws FileNotFoundException for a missing path instead of
                ' creating a file.
                file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(file)
                Dim xmlString As String = sr.ReadToEnd()
                ' The file is closed before parsing, so the handle is released while Deserialize
                ' runs. The Finally block disposes both objects if reading fails.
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

        Public Overridable Function Clone() As ComprobanteReceptor
            ' Shallow copy: the clone shares the same Domicilio object, so editing the address
            ' through one instance also changes it in the other. The PropertyChanged delegate is
            ' copied too, so handlers of the original receive the clone's notifications.
            Return CType(MemberwiseClone(), ComprobanteReceptor)
        End Function

        Private domicilioField As t_Ubicacion

        Private rfcField As String

        Private nombreField As String

    End Class
End Namespace
