#Region "Imports"

Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization


#End Region

Namespace EntityObjects.cfdRetencionV1
	#Region "RetencionesComplemento"
	
	'''<summary>
	''' Objeto RetencionesComplemento Serializable
	'''</summary>
	<Serializable(), 
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), 
	 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1")>
	Public Class RetencionesComplemento
		#Region "Propiedades Publicas"
		
        Private anyField As List(Of XmlElement)

        Public Sub New()
            MyBase.New()
            ' The list starts empty so Any can be filled right after New. The setter still accepts
            ' Nothing, and then no child elements are written.
            Me.anyField = New List(Of XmlElement)()
        End Sub

        ''' <summary>
        ''' XmlAnyElement collects every child element, whatever its name or namespace, as a raw
        ''' XmlElement. This lets extension content round-trip without a class of its own, and keeps
        ''' the order it had in the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute()>
        Public Property Any() As List(Of XmlElement)
            Get
                Return Me.anyField
            End Get
            Set(ByVal value As List(Of XmlElement))
                Me.anyField = value
            End Set
        End Property
		
		#End Region
		#Region "Propiedades Privadas"
		''' <summary>
		''' Used to serialize this object instance into XML.
		''' </summary>
		Private Shared sSerializer As XmlSerializer
		
		''' <summary>
		''' Gets a static instance of the serializer.
		''' </summary>
		Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
			Get
				' Built once per class on first use and then reused. Creating an XmlSerializer for
				' a type generates serialization code, which is costly to repeat on every call.
				If sSerializer Is Nothing Then
					sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(RetencionesComplemento))
				End If
				Return sSerializer
			End Get
		End Property
		
		#End Region
		#Region "Metodos Publicos"
		''' <summary>
		''' Serializes this object instance.
		''' </summary>
		Public Overridable Function Serialize() As System.String
			Dim reader As System.IO.StreamReader = Nothing
			Dim stream As System.IO.MemoryStream = Nothing
			' After Serializer.Serialize the position sits at the end of the stream. The Seek back
			' to 0 is what lets ReadToEnd return the XML instead of an empty string. StreamReader
			' decodes UTF-8 by default and honours a byte order mark if one is present.
			Try
				' Create a new stream.
				stream = New System.IO.MemoryStream()
				' Serialize this object asXML to the stream.
				Serializer.Serialize(stream, Me)
				' Set the stream position to zero..
				stream.Seek(0, System.IO.SeekOrigin.Begin)
				' Create a reader from the stream.
				reader = New System.IO.StreamReader(stream)
				' Return the XML from the stream via the reader.
				Return reader.ReadToEnd()
			Finally
				If Not (reader Is Nothing) Then
					' Implicitly calls reader.Close().
					reader.Dispose()
				End If
				
				' Disposing the reader already closed this stream, and a second Dispose on a
				' stream does nothing. This branch only matters when the reader was never created.
				If Not (stream Is Nothing) Then
					' Implicitly calls stream.Close().
					stream.Dispose()
				End If
			End Try
		End Function
		

		''' <summary>
		''' Deserializes a string containing XML.
		''' </summary>
		''' <param name="xml">The XML string to deserialize.</param>
		Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesComplemento, ByRef exception As Exception) As Boolean
			' Both outputs are cleared first, so on failure obj is Nothing and on success
			' exception is Nothing.
			exception = Nothing
			obj = Nothing
			' Every exception is caught, including a Nothing xml or XML that does not match this
			' type; the caller gets False instead.
			Try
				obj = RetencionesComplemento.Deserialize(xml)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function
		

		''' <summary>
		''' Deserializes a string containing XML.
		''' </summary>
		''' <param name="xml">The XML string to deserialize.</param>
		Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesComplemento) As Boolean
			' The exception is dropped here; use the three-argument overload to learn why False
			' came back.
			Dim exception As Exception = Nothing
			Return Deserialize(xml, obj, exception)
		End Function
		

		''' <summary>
		''' Deserializes a string containing XML.
		''' </summary>
		''' <param name="xml">The XML string to deserialize.</param>
		Public Shared Function Deserialize(ByVal xml As String) As RetencionesComplemento
			Dim reader As System.IO.StringReader = Nothing
			' A Nothing xml throws ArgumentNullException from StringReader. XML that is not the
			' element this class serializes to throws InvalidOperationException. Reader and reader
			' below are one variable, since Visual Basic ignores case.
			Try
				' Create a string reader.
				Reader = New System.IO.StringReader(xml)
				' Deserialize the object from XML.
				Dim result As RetencionesComplemento = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(reader)), RetencionesComplemento)
				
				' Return the resulting object.
				Return result
			Finally
				If Not (reader Is Nothing) Then
					' Implicitly calls reader.Close().
					reader.Dispose()
				End If
			End Try
		End Function
		

		''' <summary>
		''' Saves this object to the file system.
		''' </summary>
		''' <param name="fileName">The fully qualified file path.</param>
		Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
			exception = Nothing
			Try
				' The one-argument SaveToFile is Overridable, so overriding it also changes what
				' this overload does.
				SaveToFile(fileName)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function
		

		''' <summary>
		''' Saves this object to the file system.
		''' </summary>
		''' <param name="fileName">The fully qualified file path.</param>
		Public Overridable Sub SaveToFile(ByVal fileName As String)
			Dim writer As System.IO.StreamWriter = Nothing
			' CreateText creates the file or truncates an existing one and writes UTF-8. WriteLine
			' adds a line break after the XML, so the file is one newline longer than the
			' Serialize output. The folder must already exist.
			Try
				' Serialize this object
				Dim xmlString As String = Serialize()
				' Create a new file to overwrite any old data.
				Dim fi As New System.IO.FileInfo(fileName)
				writer = fi.CreateText()
				' Write the XML to the file.
				writer.WriteLine(xmlString)
				writer.Close()
			Finally
				' If Serialize throws, writer is still Nothing and no file is touched. If
				' WriteLine throws, this Dispose releases the handle, but the file is left
				' truncated or partly written.
				If Not (writer Is Nothing) Then
					writer.Dispose()
				End If
			End Try
		End Sub
		

		''' <summary>
		''' Loads an object from the file system.
		''' </summary>
		''' <param name="fileName">The fully qualified file path.</param>
		Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesComplemento, ByRef exception As Exception) As Boolean
			exception = Nothing
			' As in Deserialize, obj is Nothing whenever False is returned.
			obj = Nothing
			Try
				obj = RetencionesComplemento.LoadFromFile(fileName)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function
		

		''' <summary>
		''' Loads an object from the file system.
		''' </summary>
		''' <param name="fileName">The fully qualified file path.</param>
		Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesComplemento) As Boolean
			' The exception is dropped here; use the three-argument overload to see it.
			Dim exception As Exception = Nothing
			Return LoadFromFile(fileName, obj, exception)
		End Function
		

		''' <summary>
		''' Loads an object from the file system.
		''' </summary>
		''' <param name="fileName">The fully qualified file path.</param>
		Public Shared Function LoadFromFile(ByVal fileName As String) As RetencionesComplemento
			Dim stream As System.IO.FileStream = Nothing
			Dim reader As System.IO.StreamReader = Nothing
			' FileMode.Open throws FileNotFoundException when the file is missing. This
			' constructor shares the file for reading only, so the open fails while another
			' process holds it open for writing.
			Try
				' Open a file stream to the fully qualified file path.
				' $Review: We don't need any access but read to the file.
				' I suppose there is a chance that concurrent loaders of the bootstrap file
				' might collide otherwise.
				stream = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
				reader = New System.IO.StreamReader(stream)
				' Read the XML.
				Dim xmlString = reader.ReadToEnd()
				' Both are closed before parsing, so the file is not held open while Deserialize
				' runs. A parse error surfaces as that method's exception.
				reader.Close()
				stream.Close()
				
				' Construct a new object from the XML text.
				Return RetencionesComplemento.Deserialize(xmlString)
			Finally
				' On success both were already closed above, and Dispose on a closed stream or
				' reader does nothing. These calls matter only when ReadToEnd or the constructors
				' throw.
				If Not (stream Is Nothing) Then
					' Implicitly calls stream.Close().
					stream.Dispose()
				End If
				
				If Not (reader Is Nothing) Then
					' Implicitly calls reader.Close().
					reader.Dispose()
				End If
			End Try
		End Function
		
		#End Region
	End Class
	
	#End Region
	#Region "RetencionesEmisor"
	
	'''<summary>
	''' Objeto RetencionesEmisor Serializable
	'''</summary>
	<Serializable(), 
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), 
	 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1")>
	Public Class RetencionesEmisor
		#Region "Propiedades Publicas"
		
		''' <summary>
		''' A string attribute set to Nothing is left out of the XML and reads back as Nothing. An
		''' empty string is written as an empty attribute, e.g. RFCEmisor="".
		''' </summary>
		Private rFCEmisorField As String

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property RFCEmisor() As String
            Get
                Return Me.rFCEmisorField
            End Get
            Set(ByVal value As String)
                Me.rFCEmisorField = value
            End Set
        End Property
		
		Private nomDenRazSocEField As String

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property NomDenRazSocE() As String
            Get
                Return Me.nomDenRazSocEField
            End Get
            Set(ByVal value As String)
                Me.nomDenRazSocEField = value
            End Set
        End Property
		
		Private cURPEField As String

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property CURPE() As String
            Get
                Return Me.cURPEField
            End Get
            Set(ByVal value As String)
                Me.cURPEField = value
            End Set
        End Property
		
		#End Region
		#Region "Propiedades Privadas"
		''' <summary>
		''' Used to serialize this object instance into XML.
		''' </summary>
		Private Shared sSerializer As XmlSerializer
		
		''' <summary>
		''' Gets a static instance of the serializer.
		''' </summary>
		Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
			Get
				' Same cache as in RetencionesComplemento: one serializer per class, built on
				' first use.
				If sSerializer Is Nothing Then
					sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(RetencionesEmisor))
				End If
				Return sSerializer
			End Get
		End Property
		
		#End Region
		#Region "Metodos Publicos"
		''' <summary>
		''' Serializes this object instance.
		''' </summary>
		Public Overridable Function Serialize() As System.String
			Dim reader As System.IO.StreamReader = Nothing
			Dim stream As System.IO.MemoryStream = Nothing
			' The Seek to 0 after Serialize is required; without it ReadToEnd returns an empty
			' string.
			Try
				' Create a new stream.
				stream = New System.IO.MemoryStream()
				' Serialize this object asXML to the stream.
				Serializer.Serialize(stream, Me)
				' Set the stream position to zero..
				stream.Seek(0, System.IO.SeekOrigin.Begin)
				' Create a reader from the stream.
				reader = New System.IO.StreamReader(stream)
				' Return the XML from the stream via the reader.
				Return reader.ReadToEnd()
			Finally
				If Not (reader Is Nothing) Then
					' Implicitly calls reader.Close().
					reader.Dispose()
				End If
				
				If Not (stream Is Nothing) Then
					' Implicitly calls stream.Close().
					stream.Dispose()
				End If
			End Try
		End Function
		

		''' <summary>
		''' Deserializes a string containing XML.
		''' </summary>
		''' <param name="xml">The XML string to deserialize.</param>
		Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesEmisor, ByRef exception As Exception) As Boolean
			' Outputs are cleared first, so obj is Nothing whenever False is returned.
			exception = Nothing
			obj = Nothing
			Try
				obj = RetencionesEmisor.Deserialize(xml)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function
		

		''' <summary>
		''' Deserializes a string containing XML.
		''' </summary>
		''' <param name="xml">The XML string to deserialize.</param>
		Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesEmisor) As Boolean
			Dim exception As Exception = Nothing
			Return Deserialize(xml, obj, exception)
		End Function
		

		''' <summary>
		''' Deserializes a string containing XML.
		''' </summary>
		''' <param name="xml">The XML string to deserialize.</param>
		Public Shared Function Deserialize(ByVal xml As String) As RetencionesEmisor
			Dim reader As System.IO.StringReader = Nothing
			' Throws on Nothing xml or on XML for another element. Reader and reader are the same
			' variable.
			Try
				' Create a string reader.
				Reader = New System.IO.StringReader(xml)
				' Deserialize the object from XML.
				Dim result As RetencionesEmisor = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(reader)), RetencionesEmisor)
				
				' Return the resulting object.
				Return result
			Finally
				If Not (reader Is Nothing) Then
					' Implicitly calls reader.Close().
					reader.Dispose()
				End If
			End Try
		End Function
		

		''' <summary>
		''' Saves this object to the file system.
		''' </summary>
		''' <param name="fileName">The fully qualified file path.</param>
		Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
			exception = Nothing
			Try
				' The one-argument SaveToFile is Overridable, so an override changes this overload
				' as well.
				SaveToFile(fileName)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function
		

		''' <summary>
		''' Saves this object to the file system.
		''' </summary>
		''' <param name="fileName">The fully qualified file path.</param>
		Public Overridable Sub SaveToFile(ByVal fileName As String)
			Dim writer As System.IO.StreamWriter = Nothing
			' An existing file is overwritten, and a trailing line break follows the XML.
			Try
				' Serialize this object
				Dim xmlString As String = Serialize()
				' Create a new file to overwrite any old data.
				Dim fi As New System.IO.FileInfo(fileName)
				writer = fi.CreateText()
				' Write the XML to the file.
				writer.WriteLine(xmlString)
				writer.Close()
			Finally
				' Releases the handle if WriteLine fails; the file may then be empty or partial.
				If Not (writer Is Nothing) Then
					writer.Dispose()
				End If
			End Try
		End Sub
		

		''' <summary>
		''' Loads an object from the file system.
		''' </summary>
		''' <param name="fileName">The fully qualified file path.</param>
		Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesEmisor, ByRef exception As Exception) As Boolean
			exception = Nothing
			obj = Nothing
			Try
				obj = RetencionesEmisor.LoadFromFile(fileName)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function
		

		''' <summary>
		''' Loads an object from the file system.
		''' </summary>
		''' <param name="fileName">The fully qualified file path.</param>
		Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesEmisor) As Boolean
			Dim exception As Exception = Nothing
			Return LoadFromFile(fileName, obj, exception)
		End Function
		

		''' <summary>
		''' Loads an object from the file system.
		''' </summary>
		''' <param name="fileName">The fully qualified file path.</param>
		Public Shared Function LoadFromFile(ByVal fileName As String) As RetencionesEmisor
			Dim stream As System.IO.FileStream = Nothing
			Dim reader As System.IO.StreamReader = Nothing
			' Throws FileNotFoundException when the file is missing; other readers may have it
			' open at the same time.
			Try
				' Open a file stream to the fully qualified file path.
				' $Review: We don't need any access but read to the file.
				' I suppose there is a chance that concurrent loaders of the bootstrap file
				' might collide otherwise.
				stream = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
				reader = New System.IO.StreamReader(stream)
				' Read the XML.
				Dim xmlString = reader.ReadToEnd()
				reader.Close()
				stream.Close()
				
				' Construct a new object from the XML text.
				Return RetencionesEmisor.Deserialize(xmlString)
			Finally
				' Both are already closed on success; a second Dispose does nothing.
				If Not (stream Is Nothing) Then
					' Implicitly calls stream.Close().
					stream.Dispose()
				End If
				
				If Not (reader Is Nothing) Then
					' Implicitly calls reader.Close().
					reader.Dispose()
				End If
			End Try
		End Function
		
		#End Region
	End Class
	
	#End Region
	#Region "RetencionesPeriodo"
	
	'''<summary>
	''' Objeto RetencionesPeriodo Serializable
	'''</summary>
	<Serializable(), 
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), 
	 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1")>
	Public Class RetencionesPeriodo
		#Region "Propiedades Publicas"
		
		''' <summary>
		''' Integer attributes are always written. A period left unset serializes as MesIni="0"
		''' MesFin="0" Ejerc="0", and a missing attribute reads back as 0. Nothing here checks that
		''' months fall in 1 to 12 or that MesIni is not after MesFin.
		''' </summary>
		Private mesIniField As Integer

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property MesIni() As Integer
            Get
                Return Me.mesIniField
            End Get
            Set(ByVal value As Integer)
                Me.mesIniField = value
            End Set
        End Property
		
		Private mesFinField As Integer

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property MesFin() As Integer
            Get
                Return Me.mesFinField
            End Get
            Set(ByVal value As Integer)
                Me.mesFinField = value
            End Set
        End Property
		
		Private ejercField As Integer

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Ejerc() As Integer
            Get
                Return Me.ejercField
            End Get
            Set(ByVal value As Integer)
                Me.ejercField = value
            End Set
        End Property
		
		#End Region
		#Region "Propiedades Privadas"
		''' <summary>
		''' Used to serialize this object instance into XML.
		''' </summary>
		Private Shared sSerializer As XmlSerializer
		
		''' <summary>
		''' Gets a static instance of the serializer.
		''' </summary>
		Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
			Get
				' One serializer per class, built on first use.
				If sSerializer Is Nothing Then
					sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(RetencionesPeriodo))
				End If
				Return sSerializer
			End Get
		End Property
		
		#End Region
		#Region "Metodos Publicos"
		''' <summary>
		''' Serializes this object instance.
		''' </summary>
		Public Overridable Function Serialize() As System.String
			Dim reader As System.IO.StreamReader = Nothing
			Dim stream As System.IO.MemoryStream = Nothing
			' The Seek to 0 after Serialize is required for ReadToEnd to see the XML.
			Try
				' Create a new stream.
				stream = New System.IO.MemoryStream()
				' Serialize this object asXML to the stream.
				Serializer.Serialize(stream, Me)
				' Set the stream position to zero..
				stream.Seek(0, System.IO.SeekOrigin.Begin)
				' Create a reader from the stream.
				reader = New System.IO.StreamReader(stream)
				' Return the XML from the stream via the reader.
				Return reader.ReadToEnd()
			Finally
				If Not (reader Is Nothing) Then
					' Implicitly calls reader.Close().
					reader.Dispose()
				End If
				
				If Not (stream Is Nothing) Then
					' Implicitly calls stream.Close().
					stream.Dispose()
				End If
			End Try
		End Function
		

		''' <summary>
		''' Deserializes a string containing XML.
		''' </summary>
		''' <param name="xml">The XML string to deserialize.</param>
		Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesPeriodo, ByRef exception As Exception) As Boolean
			exception = Nothing
			obj = Nothing
			Try
				' On failure obj stays Nothing and exception holds the cause.
				obj = RetencionesPeriodo.Deserialize(xml)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function
		

		''' <summary>
		''' Deserializes a string containing XML.
		''' </summary>
		''' <param name="xml">The XML string to deserialize.</param>
		Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesPeriodo) As Boolean
			Dim exception As Exception = Nothing
			Return Deserialize(xml, obj, exception)
		End Function
		

		''' <summary>
		''' Deserializes a string containing XML.
		''' </summary>
		''' <param name="xml">The XML string to deserialize.</param>
		Public Shared Function Deserialize(ByVal xml As String) As RetencionesPeriodo
			Dim reader As System.IO.StringReader = Nothing
			' XML with non-numeric MesIni, MesFin or Ejerc makes Deserialize throw
			' InvalidOperationException.
			Try
				' Create a string reader.
				Reader = New System.IO.StringReader(xml)
				' Deserialize the object from XML.
				Dim result As RetencionesPeriodo = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(reader)), RetencionesPeriodo)
				
				' Return the resulting object.
				Return result
			Finally
				If Not (reader Is Nothing) Then
					' Implicitly calls reader.Close().
					reader.Dispose()
				End If
			End Try
		End Function
		

		''' <summary>
		''' Saves this object to the file system.
		''' </summary>
		''' <param name="fileName">The fully qualified file path.</param>
		Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
			exception = Nothing
			Try
				SaveToFile(fileName)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function
		

		''' <summary>
		''' Saves this object to the file system.
		''' </summary>
		''' <param name="fileName">The fully qualified file path.</param>
		Public Overridable Sub SaveToFile(ByVal fileName As String)
			Dim writer As System.IO.StreamWriter = Nothing
			Try
				' Serialize this object
				Dim xmlString As String = Serialize()
				' Create a new file to overwrite any old data.
				Dim fi As New System.IO.FileInfo(fileName)
				' Overwrites any existing file; the XML is followed by a line break.
				writer = fi.CreateText()
				' Write the XML to the file.
				writer.WriteLine(xmlString)
				writer.Close()
			Finally
				If Not (writer Is Nothing) Then
					writer.Dispose()
				End If
			End Try
		End Sub
		

		''' <summary>
		''' Loads an object from the file system.
		''' </summary>
		''' <param name="fileName">The fully qualified file path.</param>
		Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesPeriodo, ByRef exception As Exception) As Boolean
			exception = Nothing
			obj = Nothing
			Try
				obj = RetencionesPeriodo.LoadFromFile(fileName)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function
		

		''' <summary>
		''' Loads an object from the file system.
		''' </summary>
		''' <param name="fileName">The fully qualified file path.</param>
		Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesPeriodo) As Boolean
			Dim exception As Exception = Nothing
			Return LoadFromFile(fileName, obj, exception)
		End Function
		

		''' <summary>
		''' Loads an object from the file system.
		''' </summary>
		''' <param name="fileName">The fully qualified file path.</param>
		Public Shared Function LoadFromFile(ByVal fileName As String) As RetencionesPeriodo
			Dim stream As System.IO.FileStream = Nothing
			Dim reader As System.IO.StreamReader = Nothing
			' Throws FileNotFoundException when the file is missing.
			Try
				' Open a file stream to the fully qualified file path.
				' $Review: We don't need any access but read to the file.
				' I suppose there is a chance that concurrent loaders of the bootstrap file
				' might collide otherwise.
				stream = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
				reader = New System.IO.StreamReader(stream)
				' Read the XML.
				Dim xmlString = reader.ReadToEnd()
				reader.Close()
				stream.Close()
				
				' Construct a new object from the XML text.
				Return RetencionesPeriodo.Deserialize(xmlString)
			Finally
				If Not (stream Is Nothing) Then
					' Implicitly calls stream.Close().
					stream.Dispose()
				End If
				
				If Not (reader Is Nothing) Then
					' Implicitly calls reader.Close().
					reader.Dispose()
				End If
			End Try
		End Function
		
		#End Region
	End Class
	
	#End Region
	#Region "RetencionesReceptor"
	
	'''<summary>
	''' Objeto RetencionesReceptor Serializable
	'''</summary>
	<Serializable(), 
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), 
	 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1")>
	Public Class RetencionesReceptor
		#Region "Propiedades Publicas"
		
		Private itemField As Object

        ''' <summary>
        ''' Only RetencionesReceptorNacional or RetencionesReceptorExtranjero may be stored here.
        ''' The serializer picks the element name Nacional or Extranjero from the runtime type, and
        ''' any other type makes Serialize throw InvalidOperationException. Nothing writes no child
        ''' element at all.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Nacional", GetType(RetencionesReceptorNacional)), 
         System.Xml.Serialization.XmlElementAttribute("Extranjero", GetType(RetencionesReceptorExtranjero))>
        Public Property Item() As Object
            Get
                Return Me.itemField
            End Get
            Set(ByVal value As Object)
                Me.itemField = value
            End Set
        End Property
		
		''' <summary>
		''' An enum is a value type, so this attribute is always written. Left unset it holds 0 and
		''' is written as the member with value 0. Nothing in this class keeps it matching the type
		''' stored in Item, so callers set both.
		''' </summary>
		Private nacionalidadField As RetencionesReceptorNacionalidad

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property Nacionalidad As RetencionesReceptorNacionalidad
            Get
                Return Me.nacionalidadField
            End Get
            Set(ByVal value As RetencionesReceptorNacionalidad)
                Me.nacionalidadField = value
            End Set
        End Property
		
		#End Region
		#Region "Propiedades Privadas"
		''' <summary>
		''' Used to serialize this object instance into XML.
		''' </summary>
		Private Shared sSerializer As XmlSerializer
		
		''' <summary>
		''' Gets a static instance of the serializer.
		''' </summary>
		Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
			Get
				' The serializer for this class also covers RetencionesReceptorNacional and
				' RetencionesReceptorExtranjero, since Item can hold either.
				If sSerializer Is Nothing Then
					sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(RetencionesReceptor))
				End If
				Return sSerializer
			End Get
		End Property
		
		#End Region
		#Region "Metodos Publicos"
		''' <summary>
		''' Serializes this object instance.
		''' </summary>
		Public Overridable Function Serialize() As System.String
			Dim reader As System.IO.StreamReader = Nothing
			Dim stream As System.IO.MemoryStream = Nothing
			' The Seek to 0 after Serialize is required; Serialize throws here if Item holds a
			' type other than the two allowed.
			Try
				' Create a new stream.
				stream = New System.IO.MemoryStream()
				' Serialize this object asXML to the stream.
				Serializer.Serialize(stream, Me)
				' Set the stream position to zero..
				stream.Seek(0, System.IO.SeekOrigin.Begin)
				' Create a reader from the stream.
				reader = New System.IO.StreamReader(stream)
				' Return the XML from the stream via the reader.
				Return reader.ReadToEnd()
			Finally
				If Not (reader Is Nothing) Then
					' Implicitly calls reader.Close().
					reader.Dispose()
				End If
				
				If Not (stream Is Nothing) Then
					' Implicitly calls stream.Close().
					stream.Dispose()
				End If
			End Try
		End Function
		

		''' <summary>
		''' Deserializes a string containing XML.
		''' </summary>
		''' <param name="xml">The XML string to deserialize.</param>
		Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesReceptor, ByRef exception As Exception) As Boolean
			exception = Nothing
			obj = Nothing
			Try
				obj = RetencionesReceptor.Deserialize(xml)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function
		

		''' <summary>
		''' Deserializes a string containing XML.
		''' </summary>
		''' <param name="xml">The XML string to deserialize.</param>
		Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesReceptor) As Boolean
			Dim exception As Exception = Nothing
			Return Deserialize(xml, obj, exception)
		End Function
		

		''' <summary>
		''' Deserializes a string containing XML.
		''' </summary>
		''' <param name="xml">The XML string to deserialize.</param>
		Public Shared Function Deserialize(ByVal xml As String) As RetencionesReceptor
			Dim reader As System.IO.StringReader = Nothing
			' A child element named other than Nacional or Extranjero is not mapped to Item. A
			' Nacionalidad value matching no enum member makes Deserialize throw.
			Try
				' Create a string reader.
				Reader = New System.IO.StringReader(xml)
				' Deserialize the object from XML.
				Dim result As RetencionesReceptor = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(reader)), RetencionesReceptor)
				
				' Return the resulting object.
				Return result
			Finally
				If Not (reader Is Nothing) Then
					' Implicitly calls reader.Close().
					reader.Dispose()
				End If
			End Try
		End Function
		

		''' <summary>
		''' Saves this object to the file system.
		''' </summary>
		''' <param name="fileName">The fully qualified file path.</param>
		Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
			exception = Nothing
			Try
				SaveToFile(fileName)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function
		

		''' <summary>
		''' Saves this object to the file system.
		''' </summary>
		''' <param name="fileName">The fully qualified file path.</param>
		Public Overridable Sub SaveToFile(ByVal fileName As String)
			Dim writer As System.IO.StreamWriter = Nothing
			Try
				' Serialize this object
				Dim xmlString As String = Serialize()
				' Create a new file to overwrite any old data.
				Dim fi As New System.IO.FileInfo(fileName)
				' Overwrites any existing file; the XML is followed by a line break.
				writer = fi.CreateText()
				' Write the XML to the file.
				writer.WriteLine(xmlString)
				writer.Close()
			Finally
				If Not (writer Is Nothing) Then
					writer.Dispose()
				End If
			End Try
		End Sub
		

		''' <summary>
		''' Loads an object from the file system.
		''' </summary>
		''' <param name="fileName">The fully qualified file path.</param>
		Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesReceptor, ByRef exception As Exception) As Boolean
			exception = Nothing
			obj = Nothing
			Try
				obj = RetencionesReceptor.LoadFromFile(fileName)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function
		

		''' <summary>
		''' Loads an object from the file system.
		''' </summary>
		''' <param name="fileName">The fully qualified file path.</param>
		Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesReceptor) As Boolean
			Dim exception As Exception = Nothing
			Return LoadFromFile(fileName, obj, exception)
		End Function
		

		''' <summary>
		''' Loads an object from the file system.
		''' </summary>
		''' <param name="fileName">The fully qualified file path.</param>
		Public Shared Function LoadFromFile(ByVal fileName As String) As RetencionesReceptor
			Dim stream As System.IO.FileStream = Nothing
			Dim reader As System.IO.StreamReader = Nothing
			' Throws FileNotFoundException when the file is missing.
			Try
				' Open a file stream to the fully qualified file path.
				' $Review: We don't need any access but read to the file.
				' I suppose there is a chance that concurrent loaders of the bootstrap file
				' might collide otherwise.
				stream = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
				reader = New System.IO.StreamReader(stream)
				' Read the XML.
				Dim xmlString = reader.ReadToEnd()
				reader.Close()
				stream.Close()
				
				' Construct a new object from the XML text.
				Return RetencionesReceptor.Deserialize(xmlString)
			Finally
				If Not (stream Is Nothing) Then
					' Implicitly calls stream.Close().
					stream.Dispose()
				End If
				
				If Not (reader Is Nothing) Then
					' Implicitly calls reader.Close().
					reader.Dispose()
				End If
			End Try
		End Function
		
		#End Region
	End Class
	
	#End Region
	
End Namespace
