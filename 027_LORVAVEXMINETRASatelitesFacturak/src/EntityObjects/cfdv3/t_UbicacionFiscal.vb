' Holds a fiscal address as ten optional string properties and turns it into XML and back, with
' each property mapped to an XML attribute of the type. Every setter raises PropertyChanged
' through OnPropertyChanged when the stored value changes. One shared XmlSerializer, created on
' first use, backs both Serialize and Deserialize. SaveToFile writes the Serialize output to disk,
' and LoadFromFile reads a whole file and hands the text to Deserialize. The Boolean overloads of
' Deserialize, SaveToFile and LoadFromFile catch any exception, return False and report it through
' a ByRef parameter instead of throwing.
#Region "Imports"

Imports System
Imports System.Xml.Serialization
Imports System.IO
Imports System.Xml
Imports System.ComponentModel

#End Region

Namespace EntityObjects.cfdv3


<Serializable(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/3")>  _
Public Class t_UbicacionFiscal
    Implements INotifyPropertyChanged
    
    ''' <summary>
    ''' Each backing field stays Nothing until its setter runs. The XmlSerializer omits an attribute
    ''' whose string is Nothing, but writes an empty string as an attribute with an empty value.
    ''' </summary>
    Private calleField As String
    
    Private noExteriorField As String
    
    Private noInteriorField As String
    
    Private coloniaField As String
    
    Private localidadField As String
    
    Private referenciaField As String
    
    Private municipioField As String
    
    Private estadoField As String
    
    Private paisField As String
    
    Private codigoPostalField As String
    
    '''<remarks/>
    <XmlAttribute()>  _
    Public Property calle() As String
        Get
            Return Me.calleField
        End Get
        Set
            ' The change test depends on which side is Nothing. A stored "A" set to "A" changes
            ' nothing and raises no event. A stored "A" set to "a" or to Nothing fails the ordinal
            ' Equals, so the value is stored and the event fires. When the field is Nothing, the
            ' Else branch always stores and notifies, even when the new value is also Nothing.
            If (Not (Me.calleField) Is Nothing) Then
                If (Me.calleField.Equals(value) <> True) Then
                    Me.calleField = value
                    Me.OnPropertyChanged("calle")
                End If
            Else
                Me.calleField = value
                Me.OnPropertyChanged("calle")
            End If
        End Set
    End Property
    
    '''<remarks/>
    <XmlAttribute()>  _
    Public Property noExterior() As String
        Get
            Return Me.noExteriorField
        End Get
        Set
            ' No format check is made, so a value such as "12-B" or an empty string is stored and
            ' later written exactly as given.
            If (Not (Me.noExteriorField) Is Nothing) Then
                If (Me.noExteriorField.Equals(value) <> True) Then
                    Me.noExteriorField = value
                    Me.OnPropertyChanged("noExterior")
                End If
            Else
                Me.noExteriorField = value
                Me.OnPropertyChanged("noExterior")
            End If
        End Set
    End Property
    
    '''<remarks/>
    <XmlAttribute()>  _
    Public Property noInterior() As String
        Get
            Return Me.noInteriorField
        End Get
        Set
            If (Not (Me.noInteriorField) Is Nothing) Then
                If (Me.noInteriorField.Equals(value) <> True) Then
                    Me.noInteriorField = value
                    Me.OnPropertyChanged("noInterior")
                End If
            Else
                Me.noInteriorField = value
                Me.OnPropertyChanged("noInterior")
            End If
        End Set
    End Property
    
    '''<remarks/>
    <XmlAttribute()>  _
    Public Property colonia() As String
        Get
            Return Me.coloniaField
        End Get
        Set
            If (Not (Me.coloniaField) Is Nothing) Then
                If (Me.coloniaField.Equals(value) <> True) Then
                    Me.coloniaField = value
                    Me.OnPropertyChanged("colonia")
                End If
            Else
                Me.coloniaField = value
                Me.OnPropertyChanged("colonia")
            End If
        End Set
    End Property
    
    '''<remarks/>
    <XmlAttribute()>  _
    Public Property localidad() As String
        Get
            Return Me.localidadField
        End Get
        Set
            If (Not (Me.localidadField) Is Nothing) Then
                If (Me.localidadField.Equals(value) <> True) Then
                    Me.localidadField = value
                    Me.OnPropertyChanged("localidad")
                End If
            Else
                Me.localidadField = value
                Me.OnPropertyChanged("localidad")
            End If
        End Set
    End Property
    
    '''<remarks/>
    <XmlAttribute()>  _
    Public Property referencia() As String
        Get
            Return Me.referenciaField
        End Get
        Set
            If (Not (Me.referenciaField) Is Nothing) Then
                If (Me.referenciaField.Equals(value) <> True) Then
                    Me.referenciaField = value
                    Me.OnPropertyChanged("referencia")
                End If
            Else
                Me.referenciaField = value
                Me.OnPropertyChanged("referencia")
            End If
        End Set
    End Property
    
    '''<remarks/>
    <XmlAttribute()>  _
    Public Property municipio() As String
        Get
            Return Me.municipioField
        End Get
        Set
            If (Not (Me.municipioField) Is Nothing) Then
                If (Me.municipioField.Equals(value) <> True) Then
                    Me.municipioField = value
                    Me.OnPropertyChanged("municipio")
                End If
            Else
                Me.municipioField = value
                Me.OnPropertyChanged("municipio")
            End If
        End Set
    End Property
    
    '''<remarks/>
    <XmlAttribute()>  _
    Public Property estado() As String
        Get
            Return Me.estadoField
        End Get
        Set
            If (Not (Me.estadoField) Is Nothing) Then
                If (Me.estadoField.Equals(value) <> True) Then
                    Me.estadoField = value
                    Me.OnPropertyChanged("estado")
                End If
            Else
                Me.estadoField = value
                Me.OnPropertyChanged("estado")
            End If
        End Set
    End Property
    
    '''<remarks/>
    <XmlAttribute()>  _
    Public Property pais() As String
        Get
            Return Me.paisField
        End Get
        Set
            If (Not (Me.paisField) Is Nothing) Then
                If (Me.paisField.Equals(value) <> True) Then
                    Me.paisField = value
                    Me.OnPropertyChanged("pais")
                End If
            Else
                Me.paisField = value
                Me.OnPropertyChanged("pais")
            End If
        End Set
    End Property
    
    '''<remarks/>
    <XmlAttribute()>  _
    Public Property codigoPostal() As String
        Get
            Return Me.codigoPostalField
        End Get
        Set
            ' Because the postal code is a String, leading zeros survive a serialize and
            ' deserialize round trip, for example "01000" stays "01000".
            If (Not (Me.codigoPostalField) Is Nothing) Then
                If (Me.codigoPostalField.Equals(value) <> True) Then
                    Me.codigoPostalField = value
                    Me.OnPropertyChanged("codigoPostal")
                End If
            Else
                Me.codigoPostalField = value
                Me.OnPropertyChanged("codigoPostal")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Built lazily on the first Get and reused by every later Serialize and Deserialize call.
    ''' Setting it to Nothing makes the next Get build a fresh serializer for this type.
    ''' </summary>
    Private Shared Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(t_UbicacionFiscal))
            End If
            Return sSerializer
        End Get
        Set
            sSerializer = value
        End Set
    End Property
    
    Private Shared sSerializer As XmlSerializer
    
    ''' <summary>
    ''' Raised only by OnPropertyChanged, which every property setter calls after storing the new
    ''' value.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' Overridable, so a subclass can intercept every notification. With no subscribers, RaiseEvent
    ''' does nothing.
    ''' </summary>
    Public Overridable Sub OnPropertyChanged(ByVal info As [String])
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub
    
    ''' <summary>
    ''' Serializes into memory first and then reads the bytes back as text, so the caller receives
    ''' the whole XML document as one string.
    ''' </summary>
    Public Overridable Function Serialize() As [String]
        Dim streamReader As StreamReader = Nothing
        Dim memoryStream As MemoryStream = Nothing
        Try
            memoryStream = New MemoryStream
            Serializer.Serialize(memoryStream, Me)
            ' After serializing, the stream position sits at the end. Without rewinding to 0,
            ' ReadToEnd would return an empty string.
            memoryStream.Seek(0, SeekOrigin.Begin)
            streamReader = New StreamReader(memoryStream)
            Serialize = streamReader.ReadToEnd()
        Finally
            ' The reader is disposed first, which also closes the memory stream. Disposing the
            ' memory stream again afterwards has no further effect.
            If Not (streamReader Is Nothing) Then
                streamReader.Dispose()
            End If
            If Not (memoryStream Is Nothing) Then
                memoryStream.Dispose()
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' obj and exception are reset before the attempt, so on failure the caller gets obj = Nothing,
    ''' the caught exception and a False result. Malformed XML and a Nothing input, which makes
    ''' StringReader throw, both end up here.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As [String], ByRef obj As t_UbicacionFiscal, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Deserialize = True
        Catch ex As Exception
            exception = ex
            Deserialize = False
        End Try
    End Function
    
    ''' <summary>
    ''' Same as the three-argument overload, but the exception is dropped and only the Boolean
    ''' result is reported.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As [String], ByRef obj As t_UbicacionFiscal) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    
    Public Shared Overloads Function Deserialize(ByVal xml As [String]) As t_UbicacionFiscal
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            ' Parses through an XmlReader over the string. Because the serializer was built for
            ' this type, the cast only fails if the serializer has been replaced through the
            ' Serializer setter.
            Deserialize = CType(Serializer.Deserialize(XmlReader.Create(stringReader)),t_UbicacionFiscal)
        Finally
            If Not (stringReader Is Nothing) Then
                stringReader.Dispose()
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Wraps the Sub overload. Any exception, from serializing or from file access, becomes a False
    ''' result plus the exception in the ByRef parameter.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName)
            SaveToFile = True
        Catch ex As Exception
            exception = ex
            SaveToFile = False
        End Try
    End Function
    
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        Dim streamWriter As StreamWriter = Nothing
        Dim serializedXml As String
        Try
            ' Serialization runs before the file is opened, so an exception here leaves any
            ' existing file untouched.
            serializedXml = Serialize()
            Dim info As New FileInfo(fileName)
            ' CreateText creates the file or overwrites an existing one. WriteLine then adds a
            ' line break after the XML text.
            streamWriter = info.CreateText
            streamWriter.WriteLine(serializedXml)
            streamWriter.Close()
        Finally
            If Not (streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub
    
    ''' <summary>
    ''' obj starts as Nothing and stays Nothing on failure, for example when the file does not exist
    ''' or its content does not parse.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As t_UbicacionFiscal, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName)
            LoadFromFile = True
        Catch ex As Exception
            exception = ex
            LoadFromFile = False
        End Try
    End Function
    
    ''' <summary>
    ''' Same as the three-argument overload, but the caught exception is discarded.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As t_UbicacionFiscal) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As t_UbicacionFiscal
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileMode.Open requires the file to exist, so a missing path throws
            ' FileNotFoundException here.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file)
            Dim xmlString As [String] = sr.ReadToEnd()
            ' The reader and file are closed before parsing, so the file handle is not held during
            ' Deserialize. The Dispose calls in Finally still release them if reading throws.
            sr.Close()
            file.Close()
            LoadFromFile = Deserialize(xmlString)
        Finally
            If Not (file Is Nothing) Then
                file.Dispose()
            End If
            If Not (sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Returns a shallow copy. The string fields are immutable, so changing a property on the copy
    ''' does not affect the original. However, the PropertyChanged delegate is copied too, so
    ''' handlers attached to the original also receive change events raised by the clone.
    ''' </summary>
    Public Overridable Function Clone() As t_UbicacionFiscal
        Return CType(Me.MemberwiseClone,t_UbicacionFiscal)
    End Function
End Class

End Namespace
