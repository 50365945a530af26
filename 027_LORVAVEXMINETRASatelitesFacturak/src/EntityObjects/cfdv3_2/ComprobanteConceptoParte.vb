' Models one part entry in the cfd/3 namespace: descriptive attributes such as cantidad, unidad,
' noIdentificacion and descripcion, two optional amounts, and a repeated list of
' InformacionAduanera child elements. It converts to and from XML text and files through one
' lazily built XmlSerializer for this class. SaveToFile goes through Serialize, and LoadFromFile
' reads the file into a string and hands it to Deserialize(xml). For valorUnitario and importe,
' each paired Specified flag decides whether the attribute is written at all. The Boolean
' overloads catch exceptions and return them through ByRef outputs.
Namespace EntityObjects.cfdv3_2

    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3"),
     System.CodeDom.Compiler.GeneratedCode("System.Xml", "2.0.50727.5420")>
    Public Class ComprobanteConceptoParte

        ''' <summary>
        ''' This list is created in the constructor, so a new object can have items added without a
        ''' Nothing check. A caller can still replace it, including with Nothing, through the
        ''' setter.
        ''' </summary>
        Private informacionAduaneraField As System.Collections.Generic.List(Of t_InformacionAduanera)

        ''' <summary>
        ''' cantidad has no Specified companion. It is therefore always written, and an unset value
        ''' appears in the XML as cantidad="0".
        ''' </summary>
        Private cantidadField As Decimal

        Private unidadField As String

        Private noIdentificacionField As String

        Private descripcionField As String

        Private valorUnitarioField As Decimal

        ''' <summary>
        ''' This flag travels with valorUnitarioField. XmlSerializer writes the valorUnitario
        ''' attribute only when the flag is True, and sets the flag to True when it reads the
        ''' attribute. Example: setting valorUnitario to 12.5 alone produces no attribute;
        ''' valorUnitarioSpecified must also be set to True.
        ''' </summary>
        Private valorUnitarioFieldSpecified As Boolean

        Private importeField As Decimal

        ''' <summary>
        ''' This flag plays the same role for importe. A value assigned without setting this flag to
        ''' True is silently dropped on serialization.
        ''' </summary>
        Private importeFieldSpecified As Boolean

        ''' <summary>
        ''' Only the list is initialized here. The Decimal fields start at 0, the strings at Nothing
        ''' and both Specified flags at False, so neither optional amount is emitted until its flag
        ''' is set.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.informacionAduaneraField = New System.Collections.Generic.List(Of t_InformacionAduanera)()
        End Sub

        ''' <summary>
        ''' Because the attribute sits directly on the list, each item is written as its own sibling
        ''' InformacionAduanera element with no wrapping element. An empty or Nothing list produces
        ''' no such elements, and on reading, those elements are appended to the list.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("InformacionAduanera")>
        Public Property InformacionAduanera As System.Collections.Generic.List(Of t_InformacionAduanera)
            Get
                Return Me.informacionAduaneraField
            End Get
            Set(ByVal value As System.Collections.Generic.List(Of t_InformacionAduanera))
                Me.informacionAduaneraField = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal attributes are written and parsed in invariant culture form. For example, 1234.5
        ''' becomes "1234.5" regardless of the machine's regional settings.
        ''' </summary>
        <System.Xml.Serialization.XmlAttribute()>
        Public Property cantidad As Decimal
            Get
                Return Me.cantidadField
            End Get
            Set(ByVal value As Decimal)
                Me.cantidadField = value
            End Set
        End Property

        ''' <summary>
        ''' The three string attributes are omitted when Nothing, but written as an empty attribute
        ''' when set to an empty string.
        ''' </summary>
        <System.Xml.Serialization.XmlAttribute()>
        Public Property unidad As String
            Get
                Return Me.unidadField
            End Get
            Set(ByVal value As String)
                Me.unidadField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttribute()>
        Public Property noIdentificacion As String
            Get
                Return Me.noIdentificacionField
            End Get
            Set(ByVal value As String)
                Me.noIdentificacionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttribute()>
        Public Property descripcion As String
            Get
                Return Me.descripcionField
            End Get
            Set(ByVal value As String)
                Me.descripcionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttribute()>
        Public Property valorUnitario As Decimal
            Get
                Return Me.valorUnitarioField
            End Get
            Set(ByVal value As Decimal)
                Me.valorUnitarioField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps this flag itself out of the XML. XmlSerializer still recognises the
        ''' member by its name pattern, valorUnitario plus Specified, and uses it to control the
        ''' valorUnitario attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()>
        Public Property valorUnitarioSpecified As Boolean
            Get
                Return Me.valorUnitarioFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.valorUnitarioFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttribute()>
        Public Property importe As Decimal
            Get
                Return Me.importeField
            End Get
            Set(ByVal value As Decimal)
                Me.importeField = value
            End Set
        End Property

        ''' <summary>
        ''' This flag controls the importe attribute in the same way. Reading XML that has no
        ''' importe attribute leaves it False and importe at 0.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()>
        Public Property importeSpecified As Boolean
            Get
                Return Me.importeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.importeFieldSpecified = value
            End Set
        End Property

#Region "Serialization"

        ''' <summary>
        ''' Serializes current ComprobanteConceptoParte object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String

            Dim reader As IO.StreamReader = Nothing
            Dim ms As IO.MemoryStream = Nothing
            Dim xml As String = Nothing

            Try

                ' The XML is built in memory so it can be returned as a string. The list elements
                ' and all attributes are written in the same pass.
                ms = New IO.MemoryStream
                Serializer.Serialize(ms, Me)
                ' The position must return to the start after writing; otherwise the reader sees
                ' no data and an empty string is returned.
                ms.Seek(0, IO.SeekOrigin.Begin)
                reader = New IO.StreamReader(ms)
                xml = reader.ReadToEnd

            Finally

                If Not reader Is Nothing Then
                    reader.Dispose()
                End If

                If Not ms Is Nothing Then
                    ms.Dispose()
                End If

            End Try

            Return xml

        End Function

        ''' <summary>
        ''' Deserializes workflow markup into an ComprobanteConceptoParte object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output ComprobanteConceptoParte object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoParte, ByRef exception As Exception) As Boolean
            ' The outputs are cleared before the attempt, so on failure obj is Nothing and
            ' exception holds the cause.
            exception = Nothing
            obj = Nothing
            Try
                ' This delegates to the throwing overload. Malformed markup or a Nothing string
                ' becomes a False result rather than an exception.
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' This overload drops the exception detail and keeps only success or failure.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoParte) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoParte
            Dim stringReader As IO.StringReader = Nothing
            Try
                stringReader = New IO.StringReader(xml)
                ' The XmlReader reads from the in-memory string. If the root element does not
                ' match this type, XmlSerializer throws InvalidOperationException.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), ComprobanteConceptoParte)
            Finally
                If Not stringReader Is Nothing Then
                    stringReader.Dispose()
                End If

            End Try
        End Function

        ''' <summary>
        ''' Serializes current ComprobanteConceptoParte object into file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            exception = Nothing
            Try
                ' Exceptions from both serialization and file writing are captured here and
                ' reported through the ByRef argument.
                SaveToFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)

            Dim streamWriter As IO.StreamWriter = Nothing
            Try
                ' Serialization happens before the target file is opened, so an existing file is
                ' not truncated when Serialize fails.
                Dim xmlString As String = Serialize()
                Dim xmlfile As IO.FileInfo = New IO.FileInfo(fileName)
                ' CreateText overwrites any existing file at fileName. Because of WriteLine, the
                ' written content ends with a line terminator.
                streamWriter = xmlfile.CreateText
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()

            Finally
                If Not streamWriter Is Nothing Then
                    streamWriter.Dispose()
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Deserializes xml markup from file into an ComprobanteConceptoParte object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output ComprobanteConceptoParte object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoParte, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                ' A missing file, an unreadable file or invalid XML all produce False here.
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoParte) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoParte
            Dim file As IO.FileStream = Nothing
            Dim sr As IO.StreamReader = Nothing
            Dim xml As String = Nothing
            Try
                ' Opening is read-only and requires the file to exist. A missing file raises
                ' FileNotFoundException to callers of this overload.
                file = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                sr = New IO.StreamReader(file)
                xml = sr.ReadToEnd()
                sr.Close()
                file.Close()
                ' The file is fully read and closed before parsing, and the text is parsed by the
                ' same code that handles string input.
                Return Deserialize(xml)

            Finally
                If Not file Is Nothing Then
                    file.Dispose()
                End If

                If Not sr Is Nothing Then
                    sr.Dispose()
                End If

            End Try
        End Function

#End Region


        Private Shared sSerializer As Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer As Xml.Serialization.XmlSerializer
            Get
                ' The serializer is created on first use and cached in a Shared field, so its
                ' costly code generation happens once for this class.
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteConceptoParte))
                End If
                Return sSerializer
            End Get
        End Property

    End Class
End Namespace
