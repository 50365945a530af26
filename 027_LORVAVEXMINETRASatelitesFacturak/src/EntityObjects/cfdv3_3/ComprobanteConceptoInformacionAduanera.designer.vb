Namespace EntityObjects.cfdv3_3
<System.Serializable(), _
 System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3"), _
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.6.1087.0")> _
Public Class ComprobanteConceptoInformacionAduanera

    Private numeroPedimentoField As String


    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property NumeroPedimento() As String
        Get
            Return Me.numeroPedimentoField
        End Get
        Set(ByVal Value As String)
            Me.numeroPedimentoField = Value
        End Set
    End Property

    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Global.LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConceptoInformacionAduanera))
            End If
            Return sSerializer
        End Get
    End Property
    '''<summary>
    '''Serializes current EntitObject into an XML document
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Function Serialize(ByVal encoding As Text.Encoding) As String
        Dim streamReader As System.IO.StreamReader = Nothing
        Dim memoryStream As System.IO.MemoryStream = Nothing
        Try
            memoryStream = New System.IO.MemoryStream
            Dim xmlWriterSettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
            xmlWriterSettings.Encoding = encoding
            Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xmlWriterSettings)
            ' Serializes current EntityObject
            Serializer.Serialize(xmlWriter, Me)
            memoryStream.Seek(0, IO.SeekOrigin.Begin)

            streamReader = New System.IO.StreamReader(memoryStream, encoding)
            Return streamReader.ReadToEnd()
        Finally
            If (Not (streamReader) Is Nothing) Then
                streamReader.Dispose()
            End If
            If (Not (memoryStream) Is Nothing) Then
                memoryStream.Dispose()
            End If
        End Try
    End Function

    '''<summary>
    '''Serializes current EntitObject into an XML document
    '''</summary>
    '''<returns>string XML value</returns>
    Public Overridable Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)

    End Function

    '''<summary>
    '''Deserializes xml markup into an EntityObject object
    '''</summary>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if successful; otherwise, false</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Global.LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConceptoInformacionAduanera, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
        End Try
        Return False
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Global.LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConceptoInformacionAduanera) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As Global.LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConceptoInformacionAduanera
        Dim stringReader As System.IO.StringReader = Nothing
        Try
            stringReader = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), Global.LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConceptoInformacionAduanera)
        Finally
            If (Not (stringReader) Is Nothing) Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    '''<summary>
    '''Serializes current EntityObject into file
    '''</summary>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            Me.SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
        End Try
        Return False
    End Function

    '''<summary>
    '''Serializes current EntityObject into file, using UTF8 encoding
    '''</summary>
    '''<param name="fileName">Name of the file where to save</param>
    '''<param name="exception">output Exception value if failed</param>
    '''<returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.SaveToFile(fileName, Text.Encoding.UTF8, exception)

    End Function

    '''<summary>
    '''Serializes current EntityObject into file, using UTF8 encoding
    '''</summary>
    '''<param name="fileName">Name of the file where to save</param>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, Text.Encoding.UTF8)

    End Sub


    '''<summary>
    '''Serializes current EntityObject into file
    '''</summary>
    '''<param name="fileName">Name of the file where to save</param>
    Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As Text.Encoding)
        Dim streamWriter As System.IO.StreamWriter = Nothing
        Try
            Dim xmlString As String = Me.Serialize(encoding)
            streamWriter = New System.IO.StreamWriter(fileName, False, encoding)
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If (Not (streamWriter) Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    '''<summary>
    '''Deserializes xml markup from file into an ComprobanteConceptoInformacionAduanera object
    '''</summary>
    '''<param name="fileName">Name of the file to deserialize</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if successful; otherwise, false</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Global.LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConceptoInformacionAduanera, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
        End Try

        Return False
    End Function


    '''<summary>
    '''Deserializes xml markup from file into an ComprobanteConceptoInformacionAduanera object
    '''</summary>
    '''<param name="fileName">Name of the file to deserialize</param>
    '''<param name="exception">output Exception value if deserialize failed</param>
    '''<returns>true if successful; otherwise, false</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Global.LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConceptoInformacionAduanera, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Global.LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConceptoInformacionAduanera) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function


    Public Shared Function LoadFromFile(ByVal fileName As String) As Global.LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConceptoInformacionAduanera
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Global.LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConceptoInformacionAduanera
        Dim fileStream As System.IO.FileStream = Nothing
        Dim streamReader As System.IO.StreamReader = Nothing
        Try
            fileStream = New System.IO.FileStream(fileName, IO.FileMode.Open, System.IO.FileAccess.Read)
            streamReader = New System.IO.StreamReader(fileStream, encoding)
            Dim xmlString As String = streamReader.ReadToEnd()
            streamReader.Close()
            fileStream.Close()

            Return Deserialize(xmlString)
        Finally

            If (Not (fileStream) Is Nothing) Then
                fileStream.Dispose()
            End If
            If (Not (streamReader) Is Nothing) Then
                streamReader.Dispose()
            End If
        End Try
    End Function


End Class
End Namespace
