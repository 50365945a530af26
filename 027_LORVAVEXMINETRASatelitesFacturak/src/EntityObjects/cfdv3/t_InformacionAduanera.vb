Imports System.Xml.Serialization
Imports System.IO
Imports System.Xml
Imports System.ComponentModel

Namespace EntityObjects.cfdv3
    '''Nodo requerido para registrar el número, fecha y aduana de la Importación de las mercancias que 
    '''se expresan en los conceptos del comprobante, y sólo deben existir cuando se trate de operaciones de importación.
    <Serializable(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.sat.gob.mx/cfd/3")> _
    Public Class t_InformacionAduanera
        Implements System.ComponentModel.INotifyPropertyChanged
        ''' <summary>
        ''' The type carries only these three XML attributes and no child elements, so these fields
        ''' are its whole serialized state.
        ''' </summary>
        private numeroField As String
        
        private fechaField As Date
        
        private aduanaField As String
        
        private Shared sSerializer As XmlSerializer
        
        '''Atributo requerido para expresar el número de pedimento que ampara la importación del bien 
        '''que se expresa en el concepto.
        <XmlAttributeAttribute()> _
        Public Property numero As String
            Get
                Return Me.numeroField
            End Get
            Set
                ' While the field is Nothing this test fails, so any assignment raises
                ' PropertyChanged, even an assignment of Nothing. Once the field is set, assigning
                ' the same text (ordinal, case-sensitive) is ignored without an event.
                If ((Not (Me.numeroField) Is Nothing)  _
                            AndAlso Me.numeroField.Equals(value)) Then
                Else
                    Me.numeroField = value
                    Me.OnPropertyChanged("numero")
                End If
            End Set
        End Property
        
        '''Atributo requerido para precisar la fecha de expedición del pedimento
        <XmlAttributeAttribute(DataType:="date")> _
        Public Property fecha As Date
            Get
                Return Me.fechaField
            End Get
            Set
                ' Date starts at Date.MinValue, so assigning that default raises no event. Equals
                ' compares ticks only, so a change of Kind alone is not reported.
                If Me.fechaField.Equals(value) Then
                Else
                    ' DataType date writes only the calendar day. Any time of day held here is
                    ' lost after a round trip through XML and reads back as midnight.
                    Me.fechaField = value
                    Me.OnPropertyChanged("fecha")
                End If
            End Set
        End Property
        
        '''Atributo condicional para precisar la aduana por la que se  realizó la importación.  Se 
        '''compone de 2 dígitos para la aduana y 2 para la patente.
        <XmlAttributeAttribute()> _
        Public Property aduana As String
            Get
                Return Me.aduanaField
            End Get
            Set
                If ((Not (Me.aduanaField) Is Nothing)  _
                            AndAlso Me.aduanaField.Equals(value)) Then
                Else
                    Me.aduanaField = value
                    Me.OnPropertyChanged("aduana")
                End If
            End Set
        End Property
        
        Private shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If (sSerializer Is Nothing) then
                    ' Built on first use and kept for every instance. Two threads arriving first
                    ' may each build one, and the last assignment wins.
                    sSerializer = New XmlSerializer(GetType(t_InformacionAduanera))
                End If
                Return sSerializer
            End Get
        End Property
        
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        
        Public Overridable Sub OnPropertyChanged(ByVal info As String)
            ' RaiseEvent does nothing when no handler is attached. The name is passed as given, so
            ' it must match the property name exactly for bindings to refresh.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
        End Sub
        
        '''Serializes current t_InformacionAduanera object into an XML document
        '''<returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Dim Sr As StreamReader = Nothing
            Dim Ms As MemoryStream = Nothing
            Try 
                Ms = New MemoryStream
                Serializer.Serialize(Ms, Me)
                ' Serialize leaves the position at the end. Without this rewind, ReadToEnd would
                ' return an empty string.
                Ms.Seek(0,SeekOrigin.Begin)
                Sr = New StreamReader(Ms)
                Return Sr.ReadToEnd
            Finally
                If (Not (Sr) Is Nothing) then
                    ' Disposing the reader also closes the MemoryStream, so the later Dispose of
                    ' Ms is a harmless repeat.
                    Sr.Dispose
                End If
                If (Not (Ms) Is Nothing) then
                    Ms.Dispose
                End If
            End Try
        End Function
        
        '''Deserializes workflow markup into an t_InformacionAduanera object
        '''<param name="xml">string workflow markup to deserialize</param>
        '''<param name="obj">Output t_InformacionAduanera object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As t_InformacionAduanera, ByRef exception As Exception) As Boolean
            exception = nothing
            ' Both outputs are cleared first, so on failure obj is Nothing and never a partly
            ' built object.
            obj = nothing
            Try
                obj = Deserialize(xml)
                Return true
            Catch ex As Exception
                exception = ex
                Return false
            End Try
        End Function
        
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As t_InformacionAduanera) As Boolean
            Dim exception As Exception = nothing
            Return Deserialize(xml, obj, exception)
        End Function
        
        Public Shared Function Deserialize(ByVal xml As String) As t_InformacionAduanera
            Dim stream As StringReader = nothing
            Try 
                stream = New StringReader(xml)
                ' XmlTextReader.Create is the shared XmlReader.Create, so default settings apply
                ' and a document with a DTD is rejected. Parse errors surface as
                ' InvalidOperationException, which the Boolean overloads catch.
                Deserialize = CType(Serializer.Deserialize(XmlTextReader.Create(stream)),t_InformacionAduanera)
            Finally
                If (Not (stream) Is Nothing) then
                    stream.Dispose
                End If
            End Try
        End Function
        
        '''Serializes current t_InformacionAduanera object into file
        '''<param name="fileName">full path of outupt xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            Dim result As Boolean
            exception = nothing
            Try 
                Me.SaveToFile(fileName)
                result = True
            Catch ex As Exception
                exception = ex
                result = false
            End Try
            Return result
        End Function
        
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            ' The XML is built before the file is opened, so a serialization failure leaves any
            ' existing file untouched.
            Dim xmlString As  String  = Me.Serialize
            Dim sw As StreamWriter = Nothing
            Try  
                Dim info As FileInfo = New FileInfo(fileName)
                ' CreateText creates or overwrites the file but does not create missing folders; a
                ' missing folder raises DirectoryNotFoundException.
                sw = info.CreateText
                sw.WriteLine(xmlString)
                sw.Close
            Finally
                If (Not (sw) Is Nothing) then
                    sw.Dispose
                End If
            End Try
        End Sub
        
        '''Deserializes xml markup from file into an t_InformacionAduanera object
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output t_InformacionAduanera object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As t_InformacionAduanera, ByRef exception As Exception) As Boolean
            exception = nothing
            obj = nothing
            Try 
                obj = LoadFromFile(fileName)
                Return true
            Catch ex As Exception
                exception = ex
                Return false
            End Try
        End Function
        
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As t_InformacionAduanera) As Boolean
            Dim exception As Exception = nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function
        
        Public Shared Function LoadFromFile(ByVal fileName As String) As t_InformacionAduanera
            Dim file As FileStream = nothing
            Dim sr As StreamReader = nothing
            Try 
                ' FileMode.Open throws FileNotFoundException when the file is absent. The stream
                ' allows others read access only, so opening fails while another writer holds the
                ' file.
                file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(file)
                Dim xmlString As String  = sr.ReadToEnd
                ' The file is released before parsing, so a parse error leaves no open handle. The
                ' disposals in Finally then repeat harmlessly.
                sr.Close
                file.Close
                LoadFromFile = Deserialize(xmlString)
            Finally
                If (Not (file) Is Nothing) then
                    file.Dispose
                End If
                If (Not (sr) Is Nothing) then
                    sr.Dispose
                End If
            End Try
        End Function
        
        '''create a new object that is a copy of the current instance
        '''<returns>a new object that is a copy of this instance</returns>
        Public Overridable Function Clone() As t_InformacionAduanera
            ' The copy is shallow, but the fields are strings and a Date, so changing the copy
            ' never alters the original. The hidden event field is copied too, so handlers
            ' attached to the original also receive the clone's notifications.
            Return CType(Me.MemberwiseClone,t_InformacionAduanera)
        End Function
    End Class
End Namespace
