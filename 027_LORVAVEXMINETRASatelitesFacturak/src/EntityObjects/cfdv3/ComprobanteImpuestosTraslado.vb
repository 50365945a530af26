' Holds one entry of three XML attributes (impuesto, tasa and importe) and moves it between
' objects, XML strings and files. Every setter compares the incoming value with the stored one by
' Equals; only on a difference does it store the value and raise PropertyChanged with that
' property's name argument. Serialize and Deserialize share one lazily built XmlSerializer for the
' class. SaveToFile and LoadFromFile sit on top of these: one writes the serialized text, the
' other reads a file fully and then deserializes it. Boolean overloads wrap the throwing calls,
' catch every exception and hand it back through a ByRef parameter.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.ComponentModel
Namespace EntityObjects.cfdv3
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteImpuestosTraslado
        Implements System.ComponentModel.INotifyPropertyChanged

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property impuesto() As ComprobanteImpuestosTrasladoImpuesto
            Get
                Return Me.impuestoField
            End Get
            Set(value As ComprobanteImpuestosTrasladoImpuesto)
                ' An unchanged impuesto is ignored entirely, so binding code that writes back the
                ' same value does not produce a notification loop.
                If Not Me.impuestoField.Equals(value) Then
                    Me.impuestoField = value
                    Me.OnPropertyChanged(p.a(917094478))
                End If
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property tasa() As Decimal
            Get
                Return Me.tasaField
            End Get
            Set(value As Decimal)
                ' Decimal equality ignores trailing zeros. With tasa at 0.16, assigning 0.160 is
                ' treated as no change: the stored 0.16 stays and no event fires. Assigning 0.15
                ' stores it and notifies.
                If Not Me.tasaField.Equals(value) Then
                    Me.tasaField = value
                    Me.OnPropertyChanged(p.a(917095546))
                End If
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property importe() As Decimal
            Get
                Return Me.importeField
            End Get
            Set(value As Decimal)
                ' Works like tasa: only a numerically different importe is stored and announced.
                If Not Me.importeField.Equals(value) Then
                    Me.importeField = value
                    Me.OnPropertyChanged(p.a(917052386))
                End If
            End Set
        End Property
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
        ''' <summary>
        ''' Created once, on first use by any instance, and kept for the life of the class, so that
        ''' later calls do not pay the cost of building a new XmlSerializer.
        ''' </summary>
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteImpuestosTraslado))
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
            ' Overridable, so a derived class can intercept every notification. If nobody has
            ' subscribed, RaiseEvent raises nothing.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
        End Sub
        Public Overridable Function Serialize() As String
            Dim xmlReader As StreamReader = Nothing
            Dim memoryStream As MemoryStream = Nothing

            Try
                memoryStream = New MemoryStream()
                Serializer.Serialize(memoryStream, Me)
                ' The write leaves the position at the end of the buffer. Without the seek back to
                ' the start, the reader would find nothing and the method would return an empty
                ' string.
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
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As Exception) As Boolean
            ' The outputs are cleared up front so a failed call never leaves a stale object in
            ' obj. exception is filled only in the Catch.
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

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosTraslado) As Boolean
            ' Nothing given to a ByRef parameter becomes a temporary, so any caught exception is
            ' thrown away here.
            Return Deserialize(xml, obj, Nothing)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosTraslado
            Dim xmlReader As StringReader = Nothing

            Try
                ' A Nothing xml makes StringReader throw ArgumentNullException. Bad XML or the
                ' wrong root element makes the serializer throw InvalidOperationException, which
                ' the Boolean overloads report as False.
                xmlReader = New StringReader(xml)
                Return _
                    CType(Serializer.Deserialize(System.Xml.XmlReader.Create(CType(xmlReader, TextReader))), ComprobanteImpuestosTraslado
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
                ' The XML is built before the file is created, so if serialization throws, no file
                ' is created or truncated.
                Dim xmlString As String = Serialize()
                Dim xmlFile As New FileInfo(fileName)
                ' CreateText overwrites any existing file with UTF-8 text. WriteLine leaves one
                ' trailing line break after the document.
                streamWriter = xmlFile.CreateText()
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose()
                End If
            End Try
        End Sub
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As Exception) As Boolean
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

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosTraslado) As Boolean
            Return LoadFromFile(fileName, obj, Nothing)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestosTraslado
            Dim file As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                ' Opening read-only with FileMode.Open fails with FileNotFoundException when the
                ' path does not exist, rather than creating a file.
                file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(file)
                Dim xmlString As String = sr.ReadToEnd()
                ' Closing here, before Deserialize, frees the file handle during parsing. The
                ' Finally block still disposes both if reading throws.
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

        Public Overridable Function Clone() As ComprobanteImpuestosTraslado
            ' The copy is shallow, and the PropertyChanged delegate field is copied with the rest,
            ' so subscribers of the original also hear changes made on the clone.
            Return CType(MemberwiseClone(), ComprobanteImpuestosTraslado)
        End Function

        Private impuestoField As ComprobanteImpuestosTrasladoImpuesto

        Private tasaField As Decimal

        Private importeField As Decimal

    End Class
End Namespace
