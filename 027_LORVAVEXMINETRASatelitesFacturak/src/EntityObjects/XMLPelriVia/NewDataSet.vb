Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Imports LORVAVEX.MinetraLogic.Reportes

Namespace EntityObjects.XMLPelriVia

''' <summary>
''' Holds a list of Comprobante records with no XML namespace on the root element, and provides
''' string, file and clone helpers around one cached XmlSerializer.
''' </summary>
<System.SerializableAttribute(), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420")> _
Public Class NewDataSet

    ''' <summary>
    ''' XmlElement on a list writes each item as a sibling Comprobante element directly under the
    ''' root, with no wrapping element. An empty list writes no children at all.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Comprobante")> _
    Public Property Items() As List(Of Comprobante)
        Get
            Return Me.itemsField
        End Get
        Set(value As List(Of Comprobante))
            Me.itemsField = value
        End Set
    End Property

    Private itemsField As List(Of Comprobante)

    Public Sub New()
        MyBase.New()
        ' Starts as an empty list so callers can add items without checking for Nothing.
        Me.itemsField = New List(Of Comprobante)()
    End Sub


#Region "Serialize/Deserialize"

    ''' <summary>
    ''' Serializes current NewDataSet object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize() As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ms = New MemoryStream()
            Serializer.Serialize(ms, Me)
            ' Rewind after writing; otherwise ReadToEnd starts at the end of the stream and
            ' returns an empty string.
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
    ''' Deserializes workflow markup into an NewDataSet object
    ''' </summary>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="obj">Output NewDataSet object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function Deserialize(xml As String, ByRef obj As NewDataSet, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        ' Both outputs are cleared before the attempt, so a failure leaves obj as Nothing and
        ' exception holding the cause.
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(xml As String, ByRef obj As NewDataSet) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(xml As String) As NewDataSet
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            ' Passing Nothing throws from StringReader. Malformed XML, or a root other than the
            ' one this type expects, throws from the serializer.
            Return (DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), NewDataSet))
        Finally
            If stringReader IsNot Nothing Then
                stringReader.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Serializes current NewDataSet object into file
    ''' </summary>
    ''' <param name="fileName">full path of outupt xml file</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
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
            ' The XML is built before the file is opened, so a serialization error leaves any
            ' existing file untouched.
            Dim xml As String = Serialize()

            Dim xmlfile = New FileInfo(fileName)
            ' CreateText overwrites an existing file and writes UTF-8, which matches the encoding
            ' the serializer declares.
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
    ''' Deserializes xml markup from file into an NewDataSet object
    ''' </summary>
    ''' <param name="fileName">string xml file to load and deserialize</param>
    ''' <param name="obj">Output NewDataSet object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As NewDataSet, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As NewDataSet) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As NewDataSet
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file)
            Dim xml As String = sr.ReadToEnd()

            ' Closing before parsing releases the file handle while the text is being
            ' deserialized.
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
    ''' Built on first use and then reused, because creating an XmlSerializer for a type is costly.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(NewDataSet))
            End If
            Return sSerializer
        End Get
    End Property


    ''' <summary>
    ''' Create a clone of this NewDataSet object
    ''' </summary>
    Public Overridable Function Clone() As NewDataSet
        ' MemberwiseClone is shallow, so the copy shares the same Items list and Comprobante
        ' objects with the original.
        Return DirectCast(Me.MemberwiseClone(), NewDataSet)
    End Function
End Class
End Namespace
