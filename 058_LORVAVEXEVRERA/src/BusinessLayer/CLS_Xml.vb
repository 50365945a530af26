' Moves XML between files, strings, bytes and objects. File text is loaded through XmlDocument
' before being returned, and text to be saved is parsed first, so malformed XML fails in both
' directions instead of being copied. Objects go to XML and back through XmlSerializer over UTF-8
' memory streams. The shared methods hold no state; the two attribute lookups are instance methods
' and need an instance first.
Imports System.IO
Imports System.Xml

Namespace BusinessLayer
Public Class CLS_Xml

    ''' <summary>
    ''' Reports failure through ErrorMessage instead of throwing: an empty path, a missing file or a
    ''' load error leaves the message there and returns Nothing, so callers must check for Nothing.
    ''' </summary>
    Public Shared Function GetXMLString(XMLPath As String, Optional ByRef ErrorMessage As String = "") As String

        Try
            If Not String.IsNullOrEmpty(XMLPath) AndAlso IO.File.Exists(XMLPath) Then
                Dim document As New XmlDocument()
                document.Load(XMLPath)
                Dim stringWriter As New StringWriter()
                Dim xmlTextWriter As New XmlTextWriter(stringWriter)
                document.WriteTo(xmlTextWriter)
                Return stringWriter.ToString()
            Else
                Throw New Exception("No se envio la ruta hacia el archivo XML, o este no existe")
            End If

        Catch ex As Exception
            ErrorMessage = ex.Message

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Decodes the bytes as UTF-8 without parsing them; a leading byte order mark stays as a
    ''' character at the start of the result.
    ''' </summary>
    Public Shared Function GetXMLString(XMLBytes As Byte()) As String
        Dim enc As New System.Text.UTF8Encoding
        Return enc.GetString(XMLBytes)
    End Function

    Public Shared Function WriteXMLString(FullFileName As String, XMLString As String) As Boolean
        Try

            Dim xmlDoc As New XmlDocument()
            ' Trimming matters because LoadXml rejects a declaration preceded by whitespace; any
            ' failure, including a Nothing string, is printed and rethrown below, so True is the
            ' only value returned.
            xmlDoc.LoadXml(XMLString.Trim())
            xmlDoc.Save(FullFileName)
            Return True

        Catch ex As Exception
            Dim ErrorMessage As String = String.Format("Error al escribir el archivo xml: {0}", ex.Message)
            Console.WriteLine(ErrorMessage)
            Throw New Exception(ErrorMessage)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first root-element attribute whose name matches case-insensitively, e.g. "ID"
    ''' finds id="7", or Nothing when none matches; it throws only for a Nothing document or an
    ''' empty name.
    ''' </summary>
    Public Function GetDocumentAttribute(Document As XmlDocument, AttributeName As String) As XmlAttribute

        Dim attribute As XmlAttribute = Nothing
        If Document IsNot Nothing AndAlso Not String.IsNullOrEmpty(AttributeName) Then
            If Document.DocumentElement IsNot Nothing AndAlso Document.DocumentElement.Attributes IsNot Nothing AndAlso Document.DocumentElement.Attributes.Count > 0 Then
                Dim attributes As IEnumerator = Document.DocumentElement.Attributes.GetEnumerator()

                While attributes.MoveNext()
                    Dim currentAttribute As XmlAttribute = CType(attributes.Current, XmlAttribute)

                    If [String].Compare(AttributeName, currentAttribute.Name, True) = 0 Then
                        attribute = currentAttribute
                        Exit While
                    End If

                End While

            End If

        Else
            Throw New ArgumentException("Parámetros incorrectos.")
        End If

        Return attribute

    End Function

    ''' <summary>
    ''' Only the first element with the tag, in document order, is searched. A missing node or
    ''' attribute yields an empty string; the exception below is raised only for a Nothing document
    ''' or empty names.
    ''' </summary>
    Public Function GetAttributeFromNode(Document As XmlDocument, NodeName As String, AttributeName As String) As String

        Dim Result As String = String.Empty

        If Document IsNot Nothing AndAlso Not String.IsNullOrEmpty(NodeName) AndAlso Not String.IsNullOrEmpty(AttributeName) Then
            Dim NodeList As XmlNodeList = Document.GetElementsByTagName(NodeName)

            If NodeList IsNot Nothing AndAlso NodeList.Count > 0 AndAlso NodeList.Item(0).Attributes IsNot Nothing AndAlso NodeList.Item(0).Attributes.Count > 0 Then
                Dim attributes As IEnumerator = NodeList.Item(0).Attributes.GetEnumerator()

                While attributes.MoveNext()
                    Dim XMLattribute As XmlAttribute = CType(attributes.Current, XmlAttribute)
                    If [String].Compare(AttributeName, XMLattribute.Name, True) = 0 Then
                        Result = XMLattribute.Value
                        Exit While
                    End If
                End While

            End If

        Else
            Throw New Exception("Atributo o nodo no encontrado.")
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Replaces &lt;, &amp; and &gt; with entity references one character at a time, so "a&lt;b
    ''' &amp; c" becomes "a&amp;lt;b &amp;amp; c"; quote characters pass through unchanged.
    ''' </summary>
    Shared Function XMLScape(XMLString As String) As String

        Dim stringResult As String = String.Empty
        Dim CharString As String = String.Empty
        Dim Escape As String = String.Empty

        For Each Item As String In XMLString

            CharString = Item

            If CharString = "<" Then
                stringResult = "&lt;"
            ElseIf CharString = "&" Then
                stringResult = "&amp;"
            ElseIf CharString = ">" Then
                stringResult = "&gt;"
            Else
                stringResult = CharString
            End If

            Escape = Escape & stringResult

        Next

        XMLScape = Escape

    End Function

    ''' <summary>
    ''' Blank text or a Nothing type returns Nothing; otherwise the text is encoded as UTF-8 and
    ''' read back by an XmlSerializer for that type, and any failure is rethrown carrying only its
    ''' message.
    ''' </summary>
    Shared Function DeserializeXmlIntoObject(XmlString As String, Obj As Type) As Object
        Try

            If Not String.IsNullOrWhiteSpace(XmlString) AndAlso Not CType(Obj, Object) Is Nothing Then
                Using myStream As Stream = New MemoryStream(System.Text.Encoding.UTF8.GetBytes(XmlString))
                    Dim mySerializer As New System.Xml.Serialization.XmlSerializer(Obj)
                    Return DirectCast(mySerializer.Deserialize(myStream), Object)
                End Using
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error al intentar deserializar el objeto : {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Uses the object's runtime type. UTF-8 without a byte order mark keeps the returned string
    ''' free of a leading extra character; Serialize flushes the writer, so ToArray sees every byte.
    ''' </summary>
    Shared Function SerializeObjectIntoXml(Obj As Object) As String
        Try

            If CType(Obj, Object) IsNot Nothing Then
                Using Mystream As MemoryStream = New MemoryStream()
                    Using myWriter As StreamWriter = New StreamWriter(Mystream, New System.Text.UTF8Encoding(False))
                        Dim mySerializer = New System.Xml.Serialization.XmlSerializer(Obj.[GetType]())
                        mySerializer.Serialize(myWriter, Obj)
                        Return System.Text.Encoding.UTF8.GetString(Mystream.ToArray())
                    End Using
                End Using
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error al intentar serializar el archivo : {0}", ex.Message))
        End Try
    End Function

End Class
End Namespace
