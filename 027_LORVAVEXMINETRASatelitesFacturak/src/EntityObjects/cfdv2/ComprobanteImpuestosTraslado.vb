' Holds three values, impuesto, tasa and importe, each mapped to an XML attribute, and converts
' the object to and from XML text or a file with XmlSerializer. Every conversion goes through one
' serializer that the class creates on first use and then shares. Serialize produces the text that
' SaveToFile writes, and LoadFromFile reads a whole file into a string and passes it to
' Deserialize. The Boolean overloads wrap the throwing versions, catch any exception and hand it
' back through a ByRef parameter.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv2

	''' <summary>
	''' AnonymousType maps the class to an unnamed schema type, so it describes the content of an
	''' element nested inside another type rather than a reusable named type.
	''' </summary>
	<System.SerializableAttribute(), _
	 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2"), _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.6387")> _
	Public Class ComprobanteImpuestosTraslado

		Private impuestoField As ComprobanteImpuestosTrasladoImpuesto

		''' <summary>
		''' Decimal values are written with the invariant culture and keep their scale, so 16 is
		''' written as "16" and 16.00 as "16.00"; as value types they are always emitted, as 0 when
		''' never set.
		''' </summary>
		Private tasaField As Decimal

		<System.Xml.Serialization.XmlAttributeAttribute()> _
		Public Property impuesto() As ComprobanteImpuestosTrasladoImpuesto
			Get
				Return Me.impuestoField
			End Get
			Set(ByVal value As ComprobanteImpuestosTrasladoImpuesto)
				Me.impuestoField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttributeAttribute()> _
		Public Property tasa() As Decimal
			Get
				Return Me.tasaField
			End Get
			Set(ByVal value As Decimal)
				Me.tasaField = value
			End Set
		End Property

		Private importeField As Decimal

		<System.Xml.Serialization.XmlAttributeAttribute()> _
		Public Property importe() As Decimal
			Get
				Return Me.importeField
			End Get
			Set(ByVal value As Decimal)
				Me.importeField = value
			End Set
		End Property

#Region "serialization"
		Private Shared sSerializer As XmlSerializer

		''' <summary>
		''' Built on the first call and then reused by every Serialize and Deserialize call of this
		''' type, since constructing an XmlSerializer is costly.
		''' </summary>
		Private Shared ReadOnly Property Serializer() As XmlSerializer
			Get
				If sSerializer Is Nothing Then
					sSerializer = New XmlSerializer(GetType(ComprobanteImpuestosTraslado))
				End If
				Return sSerializer
			End Get
		End Property

		Public Overridable Function Serialize() As String
			Dim xml As String
			Dim reader As StreamReader = Nothing
			Dim stream As MemoryStream = Nothing
			Try
				stream = New MemoryStream
				Serializer.Serialize(stream, Me)
				' Serializing leaves the position at the end of the stream; without rewinding,
				' ReadToEnd would return an empty string.
				stream.Seek(0L, SeekOrigin.Begin)
				reader = New StreamReader(stream)
				xml = reader.ReadToEnd
			Finally
				' Disposing the reader also closes the stream it wraps, so the second Dispose on
				' the stream has no further effect.
				If reader IsNot Nothing Then reader.Dispose()
				If stream IsNot Nothing Then stream.Dispose()
			End Try
			Return xml
		End Function

		''' <summary>
		''' Both outputs are set to Nothing before the attempt, so on failure obj is Nothing and
		''' exception holds the caught error; assigning to the function name supplies the True
		''' result.
		''' </summary>
		Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As Exception) As Boolean
			exception = Nothing
			obj = Nothing
			Try
				obj = Deserialize(xml)
				Deserialize = True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function

		Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosTraslado) As Boolean
			' Passing Nothing for the ByRef exception discards the caught error, so this overload
			' only reports success or failure.
			Return Deserialize(xml, obj, Nothing)
		End Function

		Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosTraslado
			Dim stream As StringReader = Nothing
			Try
				stream = New StringReader(xml)

				' Throws when xml is Nothing, is not well-formed, or has a root element that does
				' not match this type.
				Return CType(Serializer.Deserialize(XmlReader.Create(stream)), ComprobanteImpuestosTraslado)
			Finally
				If stream IsNot Nothing Then stream.Dispose()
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
				Dim xmlString As String = Serialize()
				Dim fileInfo As FileInfo = New FileInfo(fileName)
				' CreateText creates the file or overwrites an existing one, and WriteLine adds a
				' line break after the XML.
				streamWriter = fileInfo.CreateText()
				streamWriter.WriteLine(xmlString)
				streamWriter.Close()
			Finally
				If streamWriter IsNot Nothing Then streamWriter.Dispose()
			End Try
		End Sub

		Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As Exception) As Boolean
			exception = Nothing
			obj = Nothing
			Try
				obj = LoadFromFile(fileName)
				Return True
			Catch e As Exception
				exception = e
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
				' FileMode.Open throws when the file does not exist; the whole content is read and
				' the file closed before parsing starts.
				file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
				sr = New StreamReader(file)
				Dim xmlString As String = sr.ReadToEnd()
				sr.Close()
				file.Close()

				Return Deserialize(xmlString)
			Finally
				If file IsNot Nothing Then file.Dispose()
				If sr IsNot Nothing Then sr.Dispose()
			End Try
		End Function
#End Region
	End Class

End Namespace
