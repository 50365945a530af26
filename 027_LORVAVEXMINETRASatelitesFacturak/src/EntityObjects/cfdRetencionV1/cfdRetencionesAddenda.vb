' Maps an XML withholding document onto objects and back. Retenciones is the root element: it
' holds child objects for issuer, receiver, period, totals, complement and addenda, plus string,
' date and coded attributes. RetencionesAddenda carries arbitrary XML elements. Each class offers
' Serialize/Deserialize for strings and SaveToFile/LoadFromFile for files. The file methods go
' through the string methods, and those use a lazily built shared XmlSerializer for their own
' type. The Boolean overloads wrap the throwing ones, turning any exception into False plus an
' output exception.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Imports LORVAVEX.MinetraLogic.Reportes
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityHelpers.SAT

Namespace EntityObjects.cfdRetencionV1
''NO SE MOLESTEN EN MOVER NUEVAMENTE EL NAMESPACE 
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), _
 System.SerializableAttribute(), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1", IsNullable:=False)> _
Public Class Retenciones

    ''' <summary>
    ''' Every child object is created up front, so a new instance serializes with all six child
    ''' elements present. Deserialization also starts from this constructor, so an element missing
    ''' from the input leaves its empty default in place rather than Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.addendaField = New RetencionesAddenda()
        Me.complementoField = New RetencionesComplemento()
        Me.totalesField = New RetencionesTotales()
        Me.periodoField = New RetencionesPeriodo()
        Me.receptorField = New RetencionesReceptor()
        Me.emisorField = New RetencionesEmisor()
        ' Version is the only string attribute given a value here. XmlSerializer omits attributes
        ' whose string is Nothing, so Version="" is always written while FolioInt, Sello, NumCert,
        ' Cert and DescRetenc are left out until set.
        Me.versionField = ""
    End Sub

    ''' <remarks/>
    Public Property Emisor() As RetencionesEmisor
        Get
            Return Me.emisorField
        End Get
        Set(value As RetencionesEmisor)
            Me.emisorField = value
        End Set
    End Property

    Private emisorField As RetencionesEmisor

    ''' <remarks/>
    Public Property Receptor() As RetencionesReceptor
        Get
            Return Me.receptorField
        End Get
        Set(value As RetencionesReceptor)
            Me.receptorField = value
        End Set
    End Property

    Private receptorField As RetencionesReceptor

    ''' <remarks/>
    Public Property Periodo() As RetencionesPeriodo
        Get
            Return Me.periodoField
        End Get
        Set(value As RetencionesPeriodo)
            Me.periodoField = value
        End Set
    End Property

    Private periodoField As RetencionesPeriodo

    ''' <remarks/>
    Public Property Totales() As RetencionesTotales
        Get
            Return Me.totalesField
        End Get
        Set(value As RetencionesTotales)
            Me.totalesField = value
        End Set
    End Property

    Private totalesField As RetencionesTotales

    ''' <remarks/>
    Public Property Complemento() As RetencionesComplemento
        Get
            Return Me.complementoField
        End Get
        Set(value As RetencionesComplemento)
            Me.complementoField = value
        End Set
    End Property

    Private complementoField As RetencionesComplemento

    ''' <remarks/>
    Public Property Addenda() As RetencionesAddenda
        Get
            Return Me.addendaField
        End Get
        Set(value As RetencionesAddenda)
            Me.addendaField = value
        End Set
    End Property

    Private addendaField As RetencionesAddenda

    ''' <remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property Version() As String
        Get
            Return Me.versionField
        End Get
        Set(value As String)
            Me.versionField = value
        End Set
    End Property

    Private versionField As String

    ''' <remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property FolioInt() As String
        Get
            Return Me.folioIntField
        End Get
        Set(value As String)
            Me.folioIntField = value
        End Set
    End Property

    Private folioIntField As String

    ''' <remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property Sello() As String
        Get
            Return Me.selloField
        End Get
        Set(value As String)
            Me.selloField = value
        End Set
    End Property

    Private selloField As String

    ''' <remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property NumCert() As String
        Get
            Return Me.numCertField
        End Get
        Set(value As String)
            Me.numCertField = value
        End Set
    End Property

    Private numCertField As String

    ''' <remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property Cert() As String
        Get
            Return Me.certField
        End Get
        Set(value As String)
            Me.certField = value
        End Set
    End Property

    Private certField As String

    ''' <remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property FechaExp() As Date
        Get
            Return Me.fechaExpField
        End Get
        Set(value As Date)
            Me.fechaExpField = value
        End Set
    End Property

    ''' <summary>
    ''' Date is a value type, so FechaExp is written on every serialization. If it was never set, it
    ''' is written as Date.MinValue in XML dateTime form.
    ''' </summary>
    Private fechaExpField As Date

    ''' <remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property CveRetenc() As c_Retenciones
        Get
            Return Me.cveRetencField
        End Get
        Set(value As c_Retenciones)
            Me.cveRetencField = value
        End Set
    End Property

    Private cveRetencField As c_Retenciones

    ''' <remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property DescRetenc() As String
        Get
            Return Me.descRetencField
        End Get
        Set(value As String)
            Me.descRetencField = value
        End Set
    End Property

    Private descRetencField As String

#Region "Serialize/Deserialize"

    ''' <summary>
    ''' Serializes current Retenciones object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize() As String
        ' Both locals start as Nothing so the Finally block can tell which objects were actually
        ' created if an earlier step throws.
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ms = New MemoryStream()
            ' The serializer writes bytes, including the XML declaration, into the memory stream.
            ' Any property value the serializer cannot map throws here and the exception
            ' propagates.
            Serializer.Serialize(ms, Me)
            ' The stream position sits at the end after writing. Without this rewind, ReadToEnd
            ' would return an empty string.
            ms.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(ms)

            Return sr.ReadToEnd()
        Finally
            ' The reader is disposed first, which also closes the memory stream beneath it.
            ' Disposing the MemoryStream afterwards is then a harmless repeat.
            If sr IsNot Nothing Then
                sr.Dispose()
            End If

            If ms IsNot Nothing Then
                ms.Dispose()
            End If
        End Try
    End Function


    ''' <summary>
    ''' Deserializes workflow markup into an Retenciones object
    ''' </summary>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="obj">Output Retenciones object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function Deserialize(xml As String, ByRef obj As Retenciones, ByRef exception As System.Exception) As Boolean
        ' Both outputs are cleared before the attempt, so on failure the caller always sees obj =
        ' Nothing and, on success, exception = Nothing.
        exception = Nothing
        obj = Nothing
        Try
            ' Any failure is caught and reported through the return value, including a Nothing
            ' string or malformed XML. The same holds when the root element is not Retenciones in
            ' the class's namespace.
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Convenience overload that discards the exception and only reports success or failure.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As Retenciones) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(xml As String) As Retenciones
        Dim stringReader As StringReader = Nothing
        Try
            ' The XML string is read through an XmlReader with default settings, and the result is
            ' cast to Retenciones. A wrong root element makes Deserialize throw
            ' InvalidOperationException, which reaches the caller of this overload unhandled.
            stringReader = New StringReader(xml)
            Return (DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), Retenciones))
        Finally
            If stringReader IsNot Nothing Then
                stringReader.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Serializes current Retenciones object into file
    ''' </summary>
    ''' <param name="fileName">full path of outupt xml file</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
        ' Same pattern as Deserialize: the exception output is cleared first, then the throwing
        ' overload is run and any error is returned through it.
        exception = Nothing

        Try
            SaveToFile(fileName)
            Return True

        Catch ex As Exception
            exception = ex
            Return False

        End Try
    End Function

    Public Overridable Sub SaveToFile(fileName As String)
        Dim sw As StreamWriter = Nothing

        Try
            ' Serialization happens before the file is opened. If it throws, CreateText is never
            ' reached and an existing file at that path is left untouched.
            Dim xml As String = Serialize()

            Dim xmlfile = New FileInfo(fileName)
            ' CreateText creates the file or overwrites an existing one, writing UTF-8 text.
            sw = xmlfile.CreateText()
            ' WriteLine adds a line terminator after the XML, so the file ends with a newline that
            ' Serialize's string does not contain.
            sw.WriteLine(xml)
            ' The writer is closed explicitly on success; the Dispose in Finally then covers only
            ' the failure path and is a no-op otherwise.
            sw.Close()
        Finally
            If sw IsNot Nothing Then
                sw.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deserializes xml markup from file into an Retenciones object
    ''' </summary>
    ''' <param name="fileName">string xml file to load and deserialize</param>
    ''' <param name="obj">Output Retenciones object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As Retenciones, ByRef exception As System.Exception) As Boolean
        ' Outputs are reset first, then the throwing LoadFromFile runs; a missing file, a read
        ' error or bad XML all become False with the exception returned.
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

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As Retenciones) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As Retenciones
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileMode.Open throws if the file does not exist, so nothing is created. Read access
            ' only is requested.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file)
            ' The whole file is read into one string and the streams are closed before parsing, so
            ' the file handle is released before Deserialize does any XML work.
            Dim xml As String = sr.ReadToEnd()

            sr.Close()
            file.Close()

            ' Parsing reuses the string Deserialize, so file loading and string loading accept
            ' exactly the same input and fail the same way.
            Return Deserialize(xml)
        Finally
            ' On success both streams are already closed, and these Dispose calls are repeats.
            ' They matter only when reading throws before the Close calls.
            If file IsNot Nothing Then
                file.Dispose()
            End If
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Backing field for the lazily created serializer. It is shared by every Retenciones instance
    ''' and every static call, so the type mapping is built at most once in the normal single-caller
    ''' case.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            ' The serializer is only constructed on first use; every later call returns the same
            ' instance.
            If sSerializer Is Nothing Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Retenciones))
            End If
            Return sSerializer
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), _
 System.SerializableAttribute(), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1")> _
Public Class RetencionesAddenda

    ''' <summary>
    ''' Holds the raw elements of the addenda. No schema type is imposed on them, so any content
    ''' placed in the addenda survives a round trip as XmlElement objects.
    ''' </summary>
    Private anyField As List(Of System.Xml.XmlElement)

    ''' <remarks/>
    <System.Xml.Serialization.XmlAnyElementAttribute()> _
    Public Property Any() As List(Of System.Xml.XmlElement)
        Get
            Return Me.anyField
        End Get
        Set(value As List(Of System.Xml.XmlElement))
            Me.anyField = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        ' The list starts empty rather than Nothing, so callers can Add elements directly. An
        ' addenda with no children still yields an empty list rather than a null reference.
        Me.anyField = New List(Of System.Xml.XmlElement)()
    End Sub

#Region "Serialize/Deserialize"

    ''' <summary>
    ''' Serializes current RetencionesAddenda object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize() As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ms = New MemoryStream()
            ' Uses this class's own serializer, not the Retenciones one, so the output has
            ' RetencionesAddenda as its root instead of being wrapped in a full document.
            Serializer.Serialize(ms, Me)
            ms.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(ms)

            Return sr.ReadToEnd()
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If

            If ms IsNot Nothing Then
                ms.Dispose()
            End If
        End Try
    End Function


    ''' <summary>
    ''' Deserializes workflow markup into an RetencionesAddenda object
    ''' </summary>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="obj">Output RetencionesAddenda object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function Deserialize(xml As String, ByRef obj As RetencionesAddenda, ByRef exception As System.Exception) As Boolean
        ' Outputs are cleared before trying, so a failed parse always leaves obj as Nothing
        ' alongside the captured exception.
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

    Public Shared Function Deserialize(xml As String, ByRef obj As RetencionesAddenda) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(xml As String) As RetencionesAddenda
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            ' The input root must match the mapping built for RetencionesAddenda; an addenda
            ' element cut from a full Retenciones document must match that mapping too.
            Return (DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), RetencionesAddenda))
        Finally
            If stringReader IsNot Nothing Then
                stringReader.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Serializes current RetencionesAddenda object into file
    ''' </summary>
    ''' <param name="fileName">full path of outupt xml file</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
        ' Converts any exception from the throwing SaveToFile into a False result plus the
        ' exception, leaving the object itself unchanged.
        exception = Nothing

        Try
            SaveToFile(fileName)
            Return True

        Catch ex As Exception
            exception = ex
            Return False

        End Try
    End Function

    Public Overridable Sub SaveToFile(fileName As String)
        Dim sw As StreamWriter = Nothing

        Try
            ' The XML is produced before the target file is touched, so a serialization error
            ' cannot leave a truncated file behind.
            Dim xml As String = Serialize()

            Dim xmlfile = New FileInfo(fileName)
            sw = xmlfile.CreateText()
            sw.WriteLine(xml)
            sw.Close()
        Finally
            If sw IsNot Nothing Then
                sw.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deserializes xml markup from file into an RetencionesAddenda object
    ''' </summary>
    ''' <param name="fileName">string xml file to load and deserialize</param>
    ''' <param name="obj">Output RetencionesAddenda object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As RetencionesAddenda, ByRef exception As System.Exception) As Boolean
        ' Resets both outputs and then defers to the throwing LoadFromFile. Missing files, read
        ' errors and parse errors are all reported the same way.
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

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As RetencionesAddenda) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As RetencionesAddenda
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file)
            ' Reads the full file into memory, then closes both streams and parses the string.
            ' Input size is therefore bounded only by available memory.
            Dim xml As String = sr.ReadToEnd()

            sr.Close()
            file.Close()

            Return Deserialize(xml)
        Finally
            If file IsNot Nothing Then
                file.Dispose()
            End If
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

#End Region

    ''' <summary>
    ''' A separate lazily built serializer for RetencionesAddenda, independent of the one held by
    ''' Retenciones.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            ' Built on first call and then reused for every later Serialize and Deserialize of
            ' this type.
            If sSerializer Is Nothing Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(RetencionesAddenda))
            End If
            Return sSerializer
        End Get
    End Property
End Class

End Namespace
