' Holds numero, fecha and aduana as XML attributes and converts the object to and from XML text or
' a file. The class has a named XML type and its own root mapping, so it can describe the content
' of other elements and also stand alone as a document. A serializer created on first use is
' shared by all calls, Serialize feeds SaveToFile, LoadFromFile feeds Deserialize, and Boolean
' overloads catch exceptions and return them through a ByRef parameter.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv2

	''' <summary>
	''' IsNullable True lets the serializer write a nil root element for a Nothing object instead of
	''' omitting it.
	''' </summary>
	<System.SerializableAttribute(), _
	 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.sat.gob.mx/cfd/2", IsNullable:=True), _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.6387"), _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/2")> _
	Public Class t_InformacionAduanera

		Private numeroField As String

		''' <summary>
		''' Date is a value type, so fecha is always written, even when it was never set.
		''' </summary>
		Private fechaField As Date

		Private aduanaField As String

		<System.Xml.Serialization.XmlAttributeAttribute()> _
		Public Property numero() As String
			Get
				Return Me.numeroField
			End Get
			Set(ByVal value As String)
				Me.numeroField = value
			End Set
		End Property

		''' <summary>
		''' DataType date writes only the year-month-day part; any time of day is dropped on save
		''' and reads back as midnight.
		''' </summary>
		<System.Xml.Serialization.XmlAttributeAttribute(DataType:="date")> _
		Public Property fecha() As Date
			Get
				Return Me.fechaField
			End Get
			Set(ByVal value As Date)
				Me.fechaField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttributeAttribute()> _
		Public Property aduana() As String
			Get
				Return Me.aduanaField
			End Get
			Set(ByVal value As String)
				Me.aduanaField = value
			End Set
		End Property

#Region "serialization"
		Private Shared sSerializer As XmlSerializer

		''' <summary>
		''' Built once on first access and then reused by every serialization call of this type,
		''' since creating an XmlSerializer is costly.
		''' </summary>
		Private Shared ReadOnly Property Serializer() As XmlSerializer
			Get
				If sSerializer Is Nothing Then
					sSerializer = New XmlSerializer(GetType(t_InformacionAduanera))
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
				' Writing leaves the stream positioned at its end; without the seek, ReadToEnd
				' would return an empty string.
				stream.Seek(0L, SeekOrigin.Begin)
				reader = New StreamReader(stream)
				xml = reader.ReadToEnd
			Finally
				If reader IsNot Nothing Then reader.Dispose()
				If stream IsNot Nothing Then stream.Dispose()
			End Try
			Return xml
		End Function

		''' <summary>
		''' obj and exception are set to Nothing before the attempt, so failure leaves obj as
		''' Nothing and exception holding the error; the function-name assignment yields True.
		''' </summary>
		Public Shared Function Deserialize(ByVal xml As String, ByRef obj As t_InformacionAduanera, ByRef exception As Exception) As Boolean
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

		Public Shared Function Deserialize(ByVal xml As String, ByRef obj As t_InformacionAduanera) As Boolean
			' Nothing passed for the ByRef exception throws away the caught error, so only the
			' Boolean result reaches the caller.
			Return Deserialize(xml, obj, Nothing)
		End Function

		Public Shared Function Deserialize(ByVal xml As String) As t_InformacionAduanera
			Dim stream As StringReader = Nothing
			Try
				stream = New StringReader(xml)

				' Throws for Nothing input, XML that is not well-formed, or a root element that
				' does not match this type.
				Return CType(Serializer.Deserialize(XmlReader.Create(stream)), t_InformacionAduanera)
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
				' CreateText creates the file or overwrites an existing one, and WriteLine ends
				' the output with a line break.
				streamWriter = fileInfo.CreateText()
				streamWriter.WriteLine(xmlString)
				streamWriter.Close()
			Finally
				If streamWriter IsNot Nothing Then streamWriter.Dispose()
			End Try
		End Sub

		Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As t_InformacionAduanera, ByRef exception As Exception) As Boolean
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

		Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As t_InformacionAduanera) As Boolean
			Return LoadFromFile(fileName, obj, Nothing)
		End Function

		Public Shared Function LoadFromFile(ByVal fileName As String) As t_InformacionAduanera
			Dim file As FileStream = Nothing
			Dim sr As StreamReader = Nothing
			Try
				' FileMode.Open requires an existing file; the content is read and the file closed
				' before Deserialize runs.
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
