' Models one XML element in the CFD 3 namespace that carries six attributes and a repeated
' InformacionAduanera child list, and converts it between objects, XML strings and files. Each
' setter compares the new value with the stored one and raises PropertyChanged, using a
' class-prefixed name, only when the value changes or the stored string or list is Nothing.
' valorUnitario and importe are paired with Specified flags that decide whether XmlSerializer
' writes them. One lazily built XmlSerializer is shared for all conversions. SaveToFile goes
' through Serialize, LoadFromFile reads the file and goes through Deserialize, and the Boolean
' overloads turn exceptions into a False result.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Namespace EntityObjects.cfdv3

<Serializable(),
System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"),
System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.sat.gob.mx/cfd/3", AnonymousType:=True),
System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class ComprobanteConceptoParte
    Implements System.ComponentModel.INotifyPropertyChanged

#Region "Propiedades"

    ''' <summary>
    ''' The getter creates this list on demand, so reading the property never yields Nothing and
    ''' callers can Add items directly.
    ''' </summary>
    Private informacionAduaneraField As System.Collections.Generic.List(Of t_InformacionAduanera)
    ''' <summary>
    ''' XmlElement without XmlArray writes each item as its own InformacionAduanera element directly
    ''' under this element, with no wrapper. An empty list writes nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("InformacionAduanera")> _
    Public Property InformacionAduanera() As System.Collections.Generic.List(Of t_InformacionAduanera)
        Get
            If Me.informacionAduaneraField Is Nothing Then
                Me.informacionAduaneraField = New System.Collections.Generic.List(Of t_InformacionAduanera)()
            End If
            Return Me.informacionAduaneraField
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of t_InformacionAduanera))
            If Not Me.informacionAduaneraField Is Nothing Then
                ' List Equals compares references. Assigning the same list instance is silent,
                ' while a different list holding identical items raises the event. Assigning
                ' Nothing clears the field, and the next read creates a fresh empty list.
                If Not Me.informacionAduaneraField.Equals(value) Then
                    Me.informacionAduaneraField = value
                    Me.OnPropertyChanged("ComprobanteConceptoParte_InformacionAduanera")
                End If
            Else
                Me.informacionAduaneraField = value
                Me.OnPropertyChanged("ComprobanteConceptoParte_InformacionAduanera")
            End If
        End Set
    End Property

    ''' <summary>
    ''' cantidad has no Specified partner, so it is always written; an unset value appears as 0.
    ''' </summary>
    Private cantidadField As Decimal
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property cantidad() As Decimal
        Get
            Return Me.cantidadField
        End Get
        Set(ByVal value As Decimal)
            ' Decimal.Equals compares numeric value and ignores scale. Setting 1.00 over a stored
            ' 1.0 raises nothing, and the stored 1.0 is what gets serialized.
            If Not Me.cantidadField.Equals(value) Then
                Me.cantidadField = value
                Me.OnPropertyChanged("ComprobanteConceptoParte_cantidad")
            End If
        End Set
    End Property

    Private unidadField As String
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property unidad() As String
        Get
            Return Me.unidadField
        End Get
        Set(ByVal value As String)
            ' When the stored value is Nothing, any assignment, including Nothing, raises the
            ' event. Otherwise the comparison is ordinal and case-sensitive.
            If Not Me.unidadField Is Nothing Then
                If Not Me.unidadField.Equals(value) Then
                    Me.unidadField = value
                    Me.OnPropertyChanged("ComprobanteConceptoParte_unidad")
                End If
            Else
                Me.unidadField = value
                Me.OnPropertyChanged("ComprobanteConceptoParte_unidad")
            End If
        End Set
    End Property

    Private noIdentificacionField As String
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property noIdentificacion() As String
        Get
            Return Me.noIdentificacionField
        End Get
        Set(ByVal value As String)
            ' Same change rule as unidad: a stored Nothing is always overwritten with a
            ' notification.
            If Not Me.noIdentificacionField Is Nothing Then
                If Not Me.noIdentificacionField.Equals(value) Then
                    Me.noIdentificacionField = value
                    Me.OnPropertyChanged("ComprobanteConceptoParte_noIdentificacion")
                End If
            Else
                Me.noIdentificacionField = value
                Me.OnPropertyChanged("ComprobanteConceptoParte_noIdentificacion")
            End If
        End Set
    End Property

    Private descripcionField As String
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property descripcion() As String
        Get
            Return Me.descripcionField
        End Get
        Set(ByVal value As String)
            ' Same change rule as the other string attributes.
            If Not Me.descripcionField Is Nothing Then
                If Not Me.descripcionField.Equals(value) Then
                    Me.descripcionField = value
                    Me.OnPropertyChanged("ComprobanteConceptoParte_descripcion")
                End If
            Else
                Me.descripcionField = value
                Me.OnPropertyChanged("ComprobanteConceptoParte_descripcion")
            End If
        End Set
    End Property

    Private valorUnitarioField As Decimal
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property valorUnitario() As Decimal
        Get
            Return Me.valorUnitarioField
        End Get
        Set(ByVal value As Decimal)
            If Not Me.valorUnitarioField.Equals(value) Then
                Me.valorUnitarioField = value
                Me.OnPropertyChanged("ComprobanteConceptoParte_valorUnitario")
            End If
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer pairs this flag with valorUnitario by its name. When False, the attribute is
    ''' omitted from the output, and when reading XML the flag is set to True if the attribute is
    ''' present. For example, valorUnitario = 12.5 with the flag left False serializes without a
    ''' valorUnitario attribute.
    ''' </summary>
    Private valorUnitarioFieldSpecified As Boolean
    ''' <summary>
    ''' XmlIgnore keeps the flag itself out of the XML.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property valorUnitarioSpecified() As Boolean
        Get
            Return Me.valorUnitarioFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            If Not Me.valorUnitarioFieldSpecified.Equals(value) Then
                Me.valorUnitarioFieldSpecified = value
                ' This event name puts Specified after the class name, unlike the value
                ' properties, so listeners must match this exact string.
                Me.OnPropertyChanged("ComprobanteConceptoParteSpecified_valorUnitario")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like valorUnitario, importe is written only when importeSpecified is True. Setting importe
    ''' alone does not set the flag.
    ''' </summary>
    Private importeField As Decimal
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property importe() As Decimal
        Get
            Return Me.importeField
        End Get
        Set(ByVal value As Decimal)
            If Not Me.importeField.Equals(value) Then
                Me.importeField = value
                Me.OnPropertyChanged("ComprobanteConceptoParte_importe")
            End If
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer reads this flag to decide whether to write importe, and sets it to True when
    ''' the attribute appears in the input.
    ''' </summary>
    Private importeFieldSpecified As Boolean
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property importeSpecified() As Boolean
        Get
            Return Me.importeFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            If Not Me.importeFieldSpecified.Equals(value) Then
                Me.importeFieldSpecified = value
                Me.OnPropertyChanged("ComprobanteConceptoParteSpecified_importe")
            End If
        End Set
    End Property

#End Region

    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' Built once on first use and shared by every instance for both serializing and
            ' deserializing.
            If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(ComprobanteConceptoParte))
            Return sSerializer
        End Get
    End Property

#Region "INotifyPropertyChanged"

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Overridable Sub OnPropertyChanged(ByVal info As String)
        ' Every setter routes through this method, so overriding it changes notification for all
        ' properties. With no handlers attached, RaiseEvent does nothing.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(info))
    End Sub

#End Region

#Region "Serialize"

    ''' <summary>
    ''' Serialize a instance of ComprobanteConceptoParte to XML String
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim reader As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream()
            Serializer.Serialize(ms, Me)
            ' The serializer leaves the position at the end of the stream; without this rewind,
            ' ReadToEnd returns an empty string.
            ms.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(ms)
            Return reader.ReadToEnd()
        Finally
            If Not reader Is Nothing Then reader.Dispose()
            If Not ms Is Nothing Then ms.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Deserialize a XML string to a instance of ComprobanteConceptoParte
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoParte, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        ' Outputs are cleared first, so on failure obj is Nothing and exception holds the cause.
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoParte) As Boolean
        ' The Nothing passed as the ByRef exception argument discards the caught exception; only
        ' the Boolean tells the caller it failed.
        Return Deserialize(xml, obj, Nothing)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoParte
        Dim reader As StringReader = Nothing
        Try
            reader = New StringReader(xml)
            ' A null xml, malformed XML or mismatched content throws here, and this overload does
            ' not catch it.
            Return DirectCast(ComprobanteConceptoParte.Serializer.Deserialize(XmlReader.Create(reader)), ComprobanteConceptoParte)
        Finally
            If Not reader Is Nothing Then reader.Dispose()
        End Try
    End Function

#End Region

#Region "Save To File"

    ''' <summary>
    ''' Save a instance of ComprobanteConceptoParte to a XML File
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim streamWriter As StreamWriter = Nothing
        Try
            Dim xmlString As String = Serialize()
            Dim fileInfo As FileInfo = New FileInfo(fileName)
            ' CreateText creates or truncates the file. The trailing line break from WriteLine
            ' lies after the root element, where XML allows whitespace, so LoadFromFile still
            ' parses it.
            streamWriter = fileInfo.CreateText
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If Not streamWriter Is Nothing Then streamWriter.Dispose()
        End Try
    End Sub

#End Region

#Region "Load From File"

    ''' <summary>
    ''' Load a XML file to a instance of ComprobanteConceptoParte
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoParte, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoParte) As Boolean
        Return LoadFromFile(fileName, obj, Nothing)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoParte
        Dim fileStream As FileStream = Nothing
        Dim streamReader As StreamReader = Nothing
        Try
            ' FileMode.Open throws when the file is missing. The whole file is read into a string,
            ' so the file is closed before Deserialize parses it.
            fileStream = New FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            streamReader = New StreamReader(fileStream)
            Dim xmlString As String = streamReader.ReadToEnd()
            streamReader.Close()
            fileStream.Close()
            Return ComprobanteConceptoParte.Deserialize(xmlString)
        Finally
            If Not fileStream Is Nothing Then fileStream.Dispose()
            If Not streamReader Is Nothing Then streamReader.Dispose()
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Clona la instancia actual de ComprobanteConceptoParte
    ''' </summary>
    Public Overridable Function Clone() As ComprobanteConceptoParte
        ' MemberwiseClone is shallow. The InformacionAduanera list is shared, so adding to it
        ' through the clone also changes the original, and PropertyChanged handlers are copied as
        ' well.
        Return DirectCast(Me.MemberwiseClone(), ComprobanteConceptoParte)
    End Function

End Class

End Namespace
