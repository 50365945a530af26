' Maps a withholding document to XML so it can be written and read with XmlSerializer under the
' root namespace given in its attributes. The constructor pre-creates every child object and sets
' Version to "1.0", and one shared serializer, built on first use, backs all conversions.
' Serialize turns the object into a string and SaveToFile writes that string; LoadFromFile reads a
' file's text and passes it to Deserialize. Each chain ends at an overload that throws, while the
' ByRef overloads catch any exception and report it through a Boolean and an out exception.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization

Namespace EntityObjects.cfdRetencionV1

    ''' <summary>
    ''' These attributes make XmlSerializer emit a non-nullable root element named after the class
    ''' in this namespace; element and attribute names below come from the property names, since
    ''' none sets its own name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),
     System.SerializableAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1", IsNullable:=False)>
    Public Class Retenciones

        Inherits Object

        Private emisorField As RetencionesEmisor

        Private receptorField As RetencionesReceptor

        Private periodoField As RetencionesPeriodo

        Private totalesField As RetencionesTotales

        Private complementoField As RetencionesComplemento

        Private addendaField As RetencionesAddenda

        Private versionField As String

        Private folioIntField As String

        Private selloField As String

        Private numCertField As String

        Private certField As String

        Private fechaExpField As System.DateTime

        Private cveRetencField As c_Retenciones

        Private descRetencField As String

        ''' <summary>
        ''' XmlSerializer builds objects through this parameterless constructor, so a parsed
        ''' document missing an element keeps the empty child created here instead of Nothing, and
        ''' Version stays "1.0" when the attribute is absent. On output these non-Nothing children
        ''' are written even when empty.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.addendaField = New RetencionesAddenda()
            Me.complementoField = New RetencionesComplemento()
            Me.totalesField = New RetencionesTotales()
            Me.periodoField = New RetencionesPeriodo()
            Me.receptorField = New RetencionesReceptor()
            Me.emisorField = New RetencionesEmisor()
            Me.versionField = "1.0"
        End Sub

        ''' <summary>
        ''' Properties without XmlAttribute, Emisor through Addenda, are written as child elements;
        ''' assigning Nothing to one drops that element from the output.
        ''' </summary>
        Public Property Emisor() As RetencionesEmisor
            Get
                Return Me.emisorField
            End Get
            Set(value As RetencionesEmisor)
                Me.emisorField = value
            End Set
        End Property

        Public Property Receptor() As RetencionesReceptor
            Get
                Return Me.receptorField
            End Get
            Set(value As RetencionesReceptor)
                Me.receptorField = value
            End Set
        End Property

        Public Property Periodo() As RetencionesPeriodo
            Get
                Return Me.periodoField
            End Get
            Set(value As RetencionesPeriodo)
                Me.periodoField = value
            End Set
        End Property

        Public Property Totales() As RetencionesTotales
            Get
                Return Me.totalesField
            End Get
            Set(value As RetencionesTotales)
                Me.totalesField = value
            End Set
        End Property

        Public Property Complemento() As RetencionesComplemento
            Get
                Return Me.complementoField
            End Get
            Set(value As RetencionesComplemento)
                Me.complementoField = value
            End Set
        End Property

        Public Property Addenda() As RetencionesAddenda
            Get
                Return Me.addendaField
            End Get
            Set(value As RetencionesAddenda)
                Me.addendaField = value
            End Set
        End Property

        ''' <summary>
        ''' From here on each property is written as an attribute of the root element rather than as
        ''' a child element.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set(value As String)
                Me.versionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property FolioInt() As String
            Get
                Return Me.folioIntField
            End Get
            Set(value As String)
                Me.folioIntField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Sello() As String
            Get
                Return Me.selloField
            End Get
            Set(value As String)
                Me.selloField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property NumCert() As String
            Get
                Return Me.numCertField
            End Get
            Set(value As String)
                Me.numCertField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Cert() As String
            Get
                Return Me.certField
            End Get
            Set(value As String)
                Me.certField = value
            End Set
        End Property

        ''' <summary>
        ''' DateTime is a value type, so an unset FechaExp is DateTime.MinValue and is still
        ''' written, in xs:dateTime form.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property FechaExp() As System.DateTime
            Get
                Return Me.fechaExpField
            End Get
            Set(value As System.DateTime)
                Me.fechaExpField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as the XML text the enum maps the member to; a value that is not a defined
        ''' member makes Serialize throw.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property CveRetenc() As c_Retenciones
            Get
                Return Me.cveRetencField
            End Get
            Set(value As c_Retenciones)
                Me.cveRetencField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property DescRetenc() As String
            Get
                Return Me.descRetencField
            End Get
            Set(value As String)
                Me.descRetencField = value
            End Set
        End Property

#Region "Serializer"
        ''' <summary>
        ''' Building an XmlSerializer for a type is costly, so one is created on first access and
        ''' reused; the null check is unlocked, so concurrent first calls may each build one.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Retenciones))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Writes into a MemoryStream and rewinds to position 0; without the Seek the reader would
        ''' start at the end and return an empty string. Disposing the reader also disposes the
        ''' stream, so the second Dispose has no further effect.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim sReader As StreamReader = Nothing
            Dim scfdMemStream As MemoryStream = Nothing

            Try
                scfdMemStream = New MemoryStream()
                Serializer.Serialize(scfdMemStream, Me)
                scfdMemStream.Seek(0, SeekOrigin.Begin)
                sReader = New StreamReader(scfdMemStream)
                Return sReader.ReadToEnd()
            Finally
                If (Not (sReader) Is Nothing) Then
                    sReader.Dispose()
                End If

                If (Not (scfdMemStream) Is Nothing) Then
                    scfdMemStream.Dispose()
                End If

            End Try

        End Function

        ''' <summary>
        ''' obj and exception are cleared first so a failure leaves obj as Nothing; any parsing
        ''' exception is caught and returned instead of thrown.
        ''' </summary>
        Public Shared Function Deserialize(xml As String, ByRef obj As Retenciones, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing

            Try
                obj = Retenciones.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Same as the overload above but discards the exception, leaving only the Boolean.
        ''' </summary>
        Public Shared Function Deserialize(xml As String, ByRef obj As Retenciones) As Boolean
            Dim Exception As System.Exception = Nothing

            Return Retenciones.Deserialize(xml, obj, Exception)
        End Function

        ''' <summary>
        ''' Throws on failure: a Nothing string raises ArgumentNullException from StringReader, and
        ''' invalid XML or a wrong root element surfaces as InvalidOperationException from the
        ''' serializer.
        ''' </summary>
        Public Shared Function Deserialize(xml As String) As Retenciones
            Dim sReader As StringReader
            sReader = Nothing

            Try
                sReader = New StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sReader)), Retenciones)
            Finally
                If (Not (sReader) Is Nothing) Then
                    sReader.Dispose()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Turns any exception from the throwing SaveToFile into a False result plus that
        ''' exception.
        ''' </summary>
        Public Overridable Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing

            Try
                SaveToFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        ''' CreateText creates the file or truncates an existing one and writes UTF-8; WriteLine
        ''' adds a line break after the XML. Finally still disposes the writer when Serialize or the
        ''' write throws.
        ''' </summary>
        Public Overridable Sub SaveToFile(fileName As String)
            Dim streamWriter As StreamWriter = Nothing
            Try
                Dim xmlString As String = Serialize()
                Dim xmlFile As New FileInfo(fileName)
                streamWriter = xmlFile.CreateText()
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Clears obj first so a missing, unreadable or invalid file reports False with obj
        ''' Nothing.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Retenciones, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Retenciones) As Boolean
            Dim Exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, Exception)
        End Function

        ''' <summary>
        ''' FileMode.Open makes a missing file throw FileNotFoundException rather than create one.
        ''' The whole text is read and both streams closed before Deserialize runs, so the file is
        ''' released before parsing; the Finally disposals cover a read that throws.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As Retenciones
            Dim FileStream As FileStream = Nothing
            Dim streamReader As StreamReader = Nothing
            Try
                FileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                streamReader = New StreamReader(FileStream)
                Dim xmlString As String = streamReader.ReadToEnd()
                streamReader.Close()
                FileStream.Close()
                Return Retenciones.Deserialize(xmlString)
            Finally
                If (Not (FileStream) Is Nothing) Then
                    FileStream.Dispose()
                End If
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If
            End Try
        End Function
#End Region

    End Class

End Namespace
