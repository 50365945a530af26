' Holds a single XML attribute, numero, in the CFD 3 namespace declared on the type, and moves it
' between objects, XML strings and files. All conversions share one XmlSerializer that is built on
' first use and kept in a shared field. Serialize writes to memory and reads the text back,
' SaveToFile writes that text to disk, and LoadFromFile reads a file into a string and passes it
' to Deserialize. The Boolean overloads catch any exception, report it through a ByRef argument
' and clear the output object first.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Namespace EntityObjects.cfdv3

<Serializable(), _
    System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"), _
    System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.sat.gob.mx/cfd/3", AnonymousType:=True)> _
Public Class ComprobanteConceptoCuentaPredial
    Implements System.ComponentModel.INotifyPropertyChanged

#Region "Propiedades"
    Private numeroField As String
    <XmlAttribute()> _
    Public Property numero() As String
        Get
            Return Me.numeroField
        End Get
        Set(ByVal value As String)
            ' When the stored value is Nothing, the setter assigns and raises the event even if
            ' the new value is also Nothing. Otherwise String.Equals compares ordinally and
            ' case-sensitively, so setting "A" over "A" raises nothing, while "a" over "A" raises
            ' the event.
            If Not Me.numeroField Is Nothing Then
                If Not Me.numeroField.Equals(value) Then
                    Me.numeroField = value
                    ' The event name carries the class prefix rather than the bare property name,
                    ' so handlers must compare against this exact string.
                    Me.OnPropertyChanged("ComprobanteConceptoCuentaPredial_numero")
                End If
            Else
                Me.numeroField = value
                Me.OnPropertyChanged("ComprobanteConceptoCuentaPredial_numero")
            End If
        End Set
    End Property

#End Region

    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' Built on the first call and then reused by every later serialize and deserialize in
            ' this class.
            If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(ComprobanteConceptoCuentaPredial))
            Return sSerializer
        End Get
    End Property

#Region "INotifyPropertyChanged"

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Overridable Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(info))
    End Sub

#End Region

#Region "Serialize"

    ''' <summary>
    ''' Serialize a instance of ComprobanteConceptoCuentaPredial to XML String
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim reader As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream()
            Serializer.Serialize(ms, Me)
            ' XmlSerializer leaves the stream positioned at its end, so without rewinding
            ' ReadToEnd would return an empty string.
            ms.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(ms)
            Return reader.ReadToEnd()
        Finally
            If Not reader Is Nothing Then reader.Dispose()
            If Not ms Is Nothing Then ms.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Deserialize a XML string to a instance of ComprobanteConceptoCuentaPredial
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As System.Exception) As Boolean
        ' Both outputs are cleared first, so on failure the caller gets Nothing in obj rather than
        ' whatever it passed in.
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoCuentaPredial) As Boolean
        ' Passing Nothing for the ByRef exception argument drops the caught exception, leaving
        ' only the Boolean to report failure.
        Return Deserialize(xml, obj, Nothing)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoCuentaPredial
        Dim reader As StringReader = Nothing
        Try
            reader = New StringReader(xml)
            ' A null xml makes StringReader throw, and malformed XML makes Deserialize throw; this
            ' overload lets both propagate to the caller.
            Return DirectCast(ComprobanteConceptoCuentaPredial.Serializer.Deserialize(XmlReader.Create(reader)), ComprobanteConceptoCuentaPredial)
        Finally
            If Not reader Is Nothing Then reader.Dispose()
        End Try
    End Function

#End Region

#Region "Save To File"

    ''' <summary>
    ''' Save a instance of ComprobanteConceptoCuentaPredial to a XML File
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
            ' CreateText creates the file or truncates an existing one. WriteLine then adds a line
            ' break after the XML text.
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
    ''' Load a XML file to a instance of ComprobanteConceptoCuentaPredial
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoCuentaPredial) As Boolean
        Return LoadFromFile(fileName, obj, Nothing)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoCuentaPredial
        Dim fileStream As FileStream = Nothing
        Dim streamReader As StreamReader = Nothing
        Try
            ' FileMode.Open throws when the file does not exist. The whole content is read into a
            ' string and the streams are closed before parsing starts.
            fileStream = New FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            streamReader = New StreamReader(fileStream)
            Dim xmlString As String = streamReader.ReadToEnd()
            streamReader.Close()
            fileStream.Close()
            Return ComprobanteConceptoCuentaPredial.Deserialize(xmlString)
        Finally
            If Not fileStream Is Nothing Then fileStream.Dispose()
            If Not streamReader Is Nothing Then streamReader.Dispose()
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Clona la instancia actual de ComprobanteConceptoCuentaPredial
    ''' </summary>
    Public Overridable Function Clone() As ComprobanteConceptoCuentaPredial
        ' MemberwiseClone makes a shallow copy, and any PropertyChanged handlers attached to this
        ' instance are copied along with the string.
        Return DirectCast(Me.MemberwiseClone(), ComprobanteConceptoCuentaPredial)
    End Function

End Class

End Namespace
