Imports System.Xml.Serialization
Imports System.IO
Imports System.Xml
Imports System.ComponentModel

Namespace EntityObjects.cfdv3
    ''' <summary>
    ''' Physical address in the SAT cfd/3 namespace: ten string attributes and no child elements.
    ''' The setters store any text as given, so the catalog lengths named below (4-digit colonia,
    ''' 3-digit municipio, 2-digit estado and localidad) are not enforced by this type.
    ''' </summary>
    <Serializable(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.sat.gob.mx/cfd/3")> _
    Public Class t_Ubicacion
        Implements System.ComponentModel.INotifyPropertyChanged
        ''' <summary>
        ''' A field left as Nothing is omitted from the XML, while an empty string is written as an
        ''' empty attribute. Callers choose between the two by assigning Nothing or "".
        ''' </summary>
        private calleField As String
        
        private noExteriorField As String
        
        private noInteriorField As String
        
        private coloniaField As String
        
        private localidadField As String
        
        private referenciaField As String
        
        private municipioField As String
        
        private estadoField As String
        
        private paisField As String
        
        private codigoPostalField As String
        
        private Shared sSerializer As XmlSerializer
        
        '''Atributo condicional para expresar el de nombre de la calle donde se da el domicilio físico.
        <XmlAttributeAttribute()> _
        Public Property calle As String
            Get
                Return Me.calleField
            End Get
            Set
                ' While the field is Nothing this test fails, so the first assignment always
                ' raises PropertyChanged, even when Nothing is assigned. Every setter below
                ' follows the same rule.
                If ((Not (Me.calleField) Is Nothing)  _
                            AndAlso Me.calleField.Equals(value)) Then
                Else
                    Me.calleField = value
                    Me.OnPropertyChanged("calle")
                End If
            End Set
        End Property
        
        '''Atributo condicional para expresar el número exterior donde se da el domicilio físico.
        <XmlAttributeAttribute()> _
        Public Property noExterior As String
            Get
                Return Me.noExteriorField
            End Get
            Set
                If ((Not (Me.noExteriorField) Is Nothing)  _
                            AndAlso Me.noExteriorField.Equals(value)) Then
                Else
                    Me.noExteriorField = value
                    Me.OnPropertyChanged("noExterior")
                End If
            End Set
        End Property
        
        '''Atributo opcional para expresar el número interior, en caso de existir, donde se da el 
        '''domicilio físico
        <XmlAttributeAttribute()> _
        Public Property noInterior As String
            Get
                Return Me.noInteriorField
            End Get
            Set
                If ((Not (Me.noInteriorField) Is Nothing)  _
                            AndAlso Me.noInteriorField.Equals(value)) Then
                Else
                    Me.noInteriorField = value
                    Me.OnPropertyChanged("noInterior")
                End If
            End Set
        End Property
        
        '''Atributo condicional para expresar la colonia donde se da el domicilio físico. En caso de 
        '''que aplique deberá contener la clave de 4 dígitos del catálogo de Colonias publicado por el SAT
        <XmlAttributeAttribute()> _
        Public Property colonia As String
            Get
                Return Me.coloniaField
            End Get
            Set
                If ((Not (Me.coloniaField) Is Nothing)  _
                            AndAlso Me.coloniaField.Equals(value)) Then
                Else
                    Me.coloniaField = value
                    Me.OnPropertyChanged("colonia")
                End If
            End Set
        End Property
        
        '''Atributo opcional para expresar la localidad  donde se da el domicilio físico. En caso de 
        '''que aplique deberá contener la clave de 2 dígitos del catálogo de Localidades publicado por el SAT.
        <XmlAttributeAttribute()> _
        Public Property localidad As String
            Get
                Return Me.localidadField
            End Get
            Set
                If ((Not (Me.localidadField) Is Nothing)  _
                            AndAlso Me.localidadField.Equals(value)) Then
                Else
                    Me.localidadField = value
                    Me.OnPropertyChanged("localidad")
                End If
            End Set
        End Property
        
        '''Atributo opcional para precisar información adicional de referencia de la ubicación del 
        '''domicilio
        <XmlAttributeAttribute()> _
        Public Property referencia As String
            Get
                Return Me.referenciaField
            End Get
            Set
                If ((Not (Me.referenciaField) Is Nothing)  _
                            AndAlso Me.referenciaField.Equals(value)) Then
                Else
                    Me.referenciaField = value
                    Me.OnPropertyChanged("referencia")
                End If
            End Set
        End Property
        
        '''Atributo condicional para expresar el municipio donde se da el domicilio físico.  En caso de 
        '''que aplique deberá contener la clave de 3 dígitos del catálogo de Municipios publicado por el SAT.
        <XmlAttributeAttribute()> _
        Public Property municipio As String
            Get
                Return Me.municipioField
            End Get
            Set
                If ((Not (Me.municipioField) Is Nothing)  _
                            AndAlso Me.municipioField.Equals(value)) Then
                Else
                    Me.municipioField = value
                    Me.OnPropertyChanged("municipio")
                End If
            End Set
        End Property
        
        '''Atributo condicional para expresar el estado donde se da el domicilio físico. En caso de que 
        '''aplique deberá contener la clave de 2 dígitos del catálogo de Estados publicado por el SAT.
        <XmlAttributeAttribute()> _
        Public Property estado As String
            Get
                Return Me.estadoField
            End Get
            Set
                If ((Not (Me.estadoField) Is Nothing)  _
                            AndAlso Me.estadoField.Equals(value)) Then
                Else
                    Me.estadoField = value
                    Me.OnPropertyChanged("estado")
                End If
            End Set
        End Property
        
        '''Atributo requerido para expresar la clave del país donde se da el domicilio físico. Se debe 
        '''registrar de acuerdo a la especificación ISO 3166-1 Alfa-3 y publicados por el SAT.
        <XmlAttributeAttribute()> _
        Public Property pais As String
            Get
                Return Me.paisField
            End Get
            Set
                If ((Not (Me.paisField) Is Nothing)  _
                            AndAlso Me.paisField.Equals(value)) Then
                Else
                    ' Stored exactly as given, with no check against a three-letter ISO 3166-1
                    ' code. A change of letter case counts as a change and raises the event.
                    Me.paisField = value
                    Me.OnPropertyChanged("pais")
                End If
            End Set
        End Property
        
        '''Atributo condicional para expresar el código postal donde se da el domicilio físico.
        <XmlAttributeAttribute()> _
        Public Property codigoPostal As String
            Get
                Return Me.codigoPostalField
            End Get
            Set
                ' Held as text, so leading zeros in the postal code are kept.
                If ((Not (Me.codigoPostalField) Is Nothing)  _
                            AndAlso Me.codigoPostalField.Equals(value)) Then
                Else
                    Me.codigoPostalField = value
                    Me.OnPropertyChanged("codigoPostal")
                End If
            End Set
        End Property
        
        Private shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If (sSerializer Is Nothing) then
                    ' Created on first use and shared by all instances. Concurrent first calls may
                    ' each build one, and the last one stored is kept.
                    sSerializer = New XmlSerializer(GetType(t_Ubicacion))
                End If
                Return sSerializer
            End Get
        End Property
        
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        
        Public Overridable Sub OnPropertyChanged(ByVal info As String)
            ' This method is public, so any caller may raise the event. Setters call it through
            ' Me, so an override that skips the base call stops all notifications.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
        End Sub
        
        '''Serializes current t_Ubicacion object into an XML document
        '''<returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Dim Sr As StreamReader = Nothing
            Dim Ms As MemoryStream = Nothing
            Try 
                Ms = New MemoryStream
                Serializer.Serialize(Ms, Me)
                ' Rewind after writing; otherwise ReadToEnd starts at the end and returns an empty
                ' string.
                Ms.Seek(0,SeekOrigin.Begin)
                Sr = New StreamReader(Ms)
                Return Sr.ReadToEnd
            Finally
                If (Not (Sr) Is Nothing) then
                    Sr.Dispose
                End If
                If (Not (Ms) Is Nothing) then
                    Ms.Dispose
                End If
            End Try
        End Function
        
        '''Deserializes workflow markup into an t_Ubicacion object
        '''<param name="xml">string workflow markup to deserialize</param>
        '''<param name="obj">Output t_Ubicacion object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As t_Ubicacion, ByRef exception As Exception) As Boolean
            exception = nothing
            ' Outputs are reset before the attempt. A failed call returns False with obj set to
            ' Nothing and exception holding the cause.
            obj = nothing
            Try
                obj = Deserialize(xml)
                Return true
            Catch ex As Exception
                exception = ex
                Return false
            End Try
        End Function
        
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As t_Ubicacion) As Boolean
            Dim exception As Exception = nothing
            ' This overload drops the exception, so only the Boolean result reports failure.
            Return Deserialize(xml, obj, exception)
        End Function
        
        Public Shared Function Deserialize(ByVal xml As String) As t_Ubicacion
            Dim stream As StringReader = nothing
            Try 
                ' A Nothing argument makes StringReader throw ArgumentNullException, which the
                ' Boolean overloads turn into False.
                stream = New StringReader(xml)
                ' Default XmlReader settings apply, so a DTD in the input is rejected. A root
                ' element the serializer does not expect makes it throw InvalidOperationException.
                Deserialize = CType(Serializer.Deserialize(XmlTextReader.Create(stream)),t_Ubicacion)
            Finally
                If (Not (stream) Is Nothing) then
                    stream.Dispose
                End If
            End Try
        End Function
        
        '''Serializes current t_Ubicacion object into file
        '''<param name="fileName">full path of outupt xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            Dim result As Boolean
            exception = nothing
            Try 
                ' Serialization errors are also caught here, because Serialize runs inside the
                ' called overload.
                Me.SaveToFile(fileName)
                result = True
            Catch ex As Exception
                exception = ex
                result = false
            End Try
            Return result
        End Function
        
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            ' The XML is built before the file is touched, so a serialization failure leaves an
            ' existing file as it was.
            Dim xmlString As  String  = Me.Serialize
            Dim sw As StreamWriter = Nothing
            Try  
                Dim info As FileInfo = New FileInfo(fileName)
                ' CreateText truncates an existing file and writes UTF-8. A missing folder raises
                ' DirectoryNotFoundException.
                sw = info.CreateText
                ' WriteLine leaves a trailing line break after the XML, which Deserialize accepts
                ' as whitespace.
                sw.WriteLine(xmlString)
                sw.Close
            Finally
                If (Not (sw) Is Nothing) then
                    sw.Dispose
                End If
            End Try
        End Sub
        
        '''Deserializes xml markup from file into an t_Ubicacion object
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output t_Ubicacion object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As t_Ubicacion, ByRef exception As Exception) As Boolean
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
        
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As t_Ubicacion) As Boolean
            Dim exception As Exception = nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function
        
        Public Shared Function LoadFromFile(ByVal fileName As String) As t_Ubicacion
            Dim file As FileStream = nothing
            Dim sr As StreamReader = nothing
            Try 
                ' The file must already exist. It opens for reading with read sharing only, so
                ' opening fails while another process is writing it.
                file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(file)
                Dim xmlString As String  = sr.ReadToEnd
                ' Closing here frees the file before parsing. The Finally block still disposes
                ' both if reading throws, and otherwise repeats the disposal harmlessly.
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
        Public Overridable Function Clone() As t_Ubicacion
            ' Shallow copy: all fields are strings, so edits to the copy stay separate. The event
            ' field is copied as well, so the clone notifies the original's handlers.
            Return CType(Me.MemberwiseClone,t_Ubicacion)
        End Function
    End Class
End Namespace
