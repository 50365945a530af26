' Holds a list of server connection settings and a list of field bindings, and converts them to
' and from XML text or files through one shared XmlSerializer. Saving goes from SaveToFile to
' Serialize and then to the file; loading goes from LoadFromFile to Deserialize and then to the
' object. On both paths the Server, UserName, Password, DataBaseName and TableName of each
' non-null ServerConfig item pass through CLS_Encryption, so the file holds encrypted strings and
' the object in memory holds plain ones. SaveToFile changes those items in place and restores them
' afterwards, so the encrypt, restore and decrypt loops must name the same fields. The Boolean
' overloads wrap the throwing ones, catching any exception and returning False instead.
Imports System.Xml.Serialization
Imports LORVAVEX.EVRERA.BusinessLayer

Namespace EntityObjects
''' <summary>
''' Serialized as the root element, named after the class, with no XML namespace.
''' </summary>
<System.Serializable(), System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"), System.Xml.Serialization.XmlType(AnonymousType:=True), System.Xml.Serialization.XmlRoot([Namespace]:="", IsNullable:=False)> _
Public Class CLS_ExternalTable_Info
#Region "Public properties"

    ''' <summary>
    ''' Backing list for ServerConfig. The XmlElement attribute on the property makes each item its
    ''' own ServerConfig element directly under the root, with no wrapping list element.
    ''' </summary>
    Private serverConfigField As List(Of CLS_ExternalTable_InfoServerConfig)

    ''' <summary>
    ''' Backing list for BindingFields, written the same way as repeated BindingFields elements. Its
    ''' contents never pass through CLS_Encryption.
    ''' </summary>
    Private bindingFieldsField As List(Of CLS_ExternalTable_InfoBindingFields)

    <System.Xml.Serialization.XmlElementAttribute("ServerConfig")> _
    Public Property ServerConfig() As List(Of CLS_ExternalTable_InfoServerConfig)
        Get
            Return Me.serverConfigField
        End Get
        Set(ByVal value As List(Of CLS_ExternalTable_InfoServerConfig))
            Me.serverConfigField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("BindingFields")> _
    Public Property BindingFields() As List(Of CLS_ExternalTable_InfoBindingFields)
        Get
            Return Me.bindingFieldsField
        End Get
        Set(ByVal value As List(Of CLS_ExternalTable_InfoBindingFields))
            Me.bindingFieldsField = value
        End Set
    End Property

#End Region

#Region "Serialization"

    ''' <summary>
    ''' XmlSerializer instance for this class
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' Built on first use and then kept in sSerializer, so later calls reuse the same
            ' instance instead of generating a new serializer each time.
            If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(CLS_ExternalTable_Info))
            Return sSerializer
        End Get
    End Property
    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' Serialize object to XML document
    ''' </summary>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ' The XML is written as bytes in memory so that the chosen encoding takes effect, then
            ' read back into a string.
            ms = New System.IO.MemoryStream
            Dim wrSettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
            ' This encoding is the one named in the XML declaration and used for the bytes in the
            ' stream.
            wrSettings.Encoding = encoding
            Dim wr As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, wrSettings)
            Serializer.Serialize(wr, Me)

            ' After writing, the position is at the end of the stream; without rewinding,
            ' ReadToEnd would return an empty string.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            ' The reader detects a byte order mark if the writer emitted one and skips it, so it
            ' does not appear in the returned text.
            sr = New System.IO.StreamReader(ms)
            Return sr.ReadToEnd
        Finally
            If sr IsNot Nothing Then sr.Dispose()
            If ms IsNot Nothing Then ms.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Serialize object to XML document (using UTF-8 encoding)
    ''' </summary>
    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserialize object from XML data
    ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As CLS_ExternalTable_Info, ByRef exception As System.Exception) As Boolean
            ' Both outputs are cleared first, so on failure obj is Nothing and exception holds
            ' whatever Deserialize threw, such as malformed XML or a root element with another
            ' name.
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
        ''' <summary>
        ''' Same as the overload above, but the exception is discarded and only the True/False
        ''' result remains.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As CLS_ExternalTable_Info) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function
    Public Shared Function Deserialize(ByVal xml As String) As CLS_ExternalTable_Info
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            ' A null xml makes the StringReader constructor throw. This overload has no Catch, so
            ' every exception reaches the caller.
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), CLS_ExternalTable_Info)
        Finally
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function

#End Region

#Region "File serialization"

    ''' <summary>
    ''' Any failure of the throwing SaveToFile, whether in encryption or in file access, comes back
    ''' in exception with a False result.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Saves with UTF-8 and throws on failure, unlike the Boolean overloads.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub
    ''' <summary>
    ''' Save XML object into the file (gets XML document and saves it)
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing

        Try
            ' Items are encrypted in place before serializing, so Serialize writes the encrypted
            ' strings. Nothing items are skipped, and Id, Key and the three custom fields are
            ' stored as they are.
            If ServerConfig IsNot Nothing Then
                For Each item As CLS_ExternalTable_InfoServerConfig In ServerConfig
                    If item IsNot Nothing Then
                        item.Server = CLS_Encryption.Encrypt(item.Server)
                        item.UserName = CLS_Encryption.Encrypt(item.UserName)
                        item.Password = CLS_Encryption.Encrypt(item.Password)
                        item.DataBaseName = CLS_Encryption.Encrypt(item.DataBaseName)
                        item.TableName = CLS_Encryption.Encrypt(item.TableName)
                    End If
                Next

            End If

            Try
                Dim xml As String = Serialize(encoding)

                ' The file is written in the same encoding that Serialize declares and LoadFromFile
                ' reads.
                sw = New System.IO.StreamWriter(fileName, False, encoding)
                ' WriteLine adds a line break after the XML. Whitespace after the root element is
                ' accepted when the file is read back.
                sw.WriteLine(xml)
                sw.Close()
            Finally
                ' The live items were changed in place above, so they are decrypted again to give the
                ' caller back plain values, also when writing failed. This list of fields must stay
                ' the same as the one above and the one in LoadFromFile.
                If ServerConfig IsNot Nothing Then
                    For Each item As CLS_ExternalTable_InfoServerConfig In ServerConfig
                        If item IsNot Nothing Then
                            item.Server = CLS_Encryption.Decrypt(item.Server)
                            item.UserName = CLS_Encryption.Decrypt(item.UserName)
                            item.Password = CLS_Encryption.Decrypt(item.Password)
                            item.DataBaseName = CLS_Encryption.Decrypt(item.DataBaseName)
                            item.TableName = CLS_Encryption.Decrypt(item.TableName)
                        End If
                    Next

                End If
            End Try
        Finally
            ' Closes the writer if writing failed before Close ran; disposing after Close has no
            ' further effect.
            If sw IsNot Nothing Then sw.Dispose()
        End Try
    End Sub

#End Region

#Region "File deserialization"

    ''' <summary>
    ''' Wraps the throwing LoadFromFile. On failure obj is Nothing and exception holds the error,
    ''' for example a missing file reported by the FileStream constructor.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As CLS_ExternalTable_Info, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As CLS_ExternalTable_Info, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function
    ''' <summary>
    ''' Discards the exception and reads with UTF-8.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As CLS_ExternalTable_Info) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    ''' <summary>
    ''' Throwing form that reads with UTF-8, the same default the save overloads use.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As CLS_ExternalTable_Info
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Load XML object from the file
    ''' </summary>

    Public Function LoadOrSaveFromFile(ByVal fileName As String) As CLS_ExternalTable_Info

        ' When the file is missing, this instance is written to it first, so the file is created
        ' from the current values. Either way the result is a new object read back from the file,
        ' not Me; when the file already exists, the values in Me are not used. Example: a first
        ' run with no file writes the current values and returns a copy of them, and a later run
        ' returns whatever the file holds.
        If Not IO.File.Exists(fileName) Then
            Me.SaveToFile(fileName)
        End If

        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)

    End Function


    ''' <summary>
    ''' Reads the whole file as text in the given encoding and closes it. It then deserializes and
    ''' decrypts the five protected fields of every non-null ServerConfig item, reversing what
    ''' SaveToFile did.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As CLS_ExternalTable_Info
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            ' FileMode.Open makes a missing file throw instead of creating an empty one.
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(fs, encoding)

            Dim xml As String = sr.ReadToEnd

            ' The streams are closed as soon as the text is read, so the file is released before
            ' deserializing. The Finally block only matters when opening or reading throws.
            sr.Close()
            fs.Close()

            Dim oJson As CLS_ExternalTable_Info = Deserialize(xml)
            ' A document with no ServerConfig elements skips decryption and is returned as read.
            If (Not oJson Is Nothing) AndAlso (Not oJson.ServerConfig Is Nothing) Then

                ' Iterates the backing field, which is the same list the ServerConfig property
                ' returns.
                For Each oServerConfig As CLS_ExternalTable_InfoServerConfig In oJson.serverConfigField
                    If (Not oServerConfig Is Nothing) Then
                        oServerConfig.Server = CLS_Encryption.Decrypt(oServerConfig.Server)
                        oServerConfig.UserName = CLS_Encryption.Decrypt(oServerConfig.UserName)
                        oServerConfig.Password = CLS_Encryption.Decrypt(oServerConfig.Password)
                        oServerConfig.DataBaseName = CLS_Encryption.Decrypt(oServerConfig.DataBaseName)
                        oServerConfig.TableName = CLS_Encryption.Decrypt(oServerConfig.TableName)
                    End If
                Next

            End If

            Return oJson

        Finally
            If fs IsNot Nothing Then fs.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function

#End Region

End Class

#Region "Custom Classes"

''' <summary>
''' One group of field mappings, tagged with ConfigId (written as an xs:int element) and ConfigKey.
''' Nothing in this group is encrypted on save or decrypted on load.
''' </summary>
<System.Serializable(), System.Diagnostics.DebuggerStepThrough(), System.Xml.Serialization.XmlType(AnonymousType:=True), System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440")> _
Public Class CLS_ExternalTable_InfoBindingFields

    Inherits Object

    Private configIdField As Integer

    Private configKeyField As String

    ''' <summary>
    ''' Each list item is written as a repeated Field element directly inside its BindingFields
    ''' element.
    ''' </summary>
    Private fieldField As List(Of CLS_ExternalTable_InfoBindingFieldsField)

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="int")> _
    Public Property ConfigId() As Integer
        Get
            Return Me.configIdField
        End Get
        Set(ByVal value As Integer)
            Me.configIdField = value
        End Set
    End Property

    '''<remarks/>
    Public Property ConfigKey() As String
        Get
            Return Me.configKeyField
        End Get
        Set(ByVal value As String)
            Me.configKeyField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Field")> _
    Public Property Field() As List(Of CLS_ExternalTable_InfoBindingFieldsField)
        Get
            Return Me.fieldField
        End Get
        Set(ByVal value As List(Of CLS_ExternalTable_InfoBindingFieldsField))
            Me.fieldField = value
        End Set
    End Property
End Class


''' <summary>
''' Pairs FieldName with BindingFieldName. Both are written as plain child elements and never pass
''' through CLS_Encryption.
''' </summary>
<System.Serializable(), System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"), System.Diagnostics.DebuggerStepThrough(), System.Xml.Serialization.XmlType(AnonymousType:=True)> _
Public Class CLS_ExternalTable_InfoBindingFieldsField

    Inherits Object

    Private fieldNameField As String

    Private bindingFieldNameField As String

    Public Property FieldName() As String
        Get
            Return Me.fieldNameField
        End Get
        Set(ByVal value As String)
            Me.fieldNameField = value
        End Set
    End Property

    Public Property BindingFieldName() As String
        Get
            Return Me.bindingFieldNameField
        End Get
        Set(ByVal value As String)
            Me.bindingFieldNameField = value
        End Set
    End Property
End Class

''' <summary>
''' Settings for one server entry. SaveToFile encrypts and LoadFromFile decrypts Server, UserName,
''' Password, DataBaseName and TableName, while Id, Key and CustomField1 to CustomField3 are stored
''' as they are.
''' </summary>
<System.Serializable(), XmlType(AnonymousType:=True), System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440")> _
Public Class CLS_ExternalTable_InfoServerConfig

    Inherits Object

    Private idField As Integer

    Private keyField As String

    Private serverField As String

    Private userNameField As String

    Private passwordField As String

    Private dataBaseNameField As String

    Private TableNameField As String

    Private customField1Field As String

    Private customField2Field As String

    Private customField3Field As String

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="int")> _
    Public Property Id() As Integer
        Get
            Return Me.idField
        End Get
        Set(ByVal value As Integer)
            Me.idField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Key() As String
        Get
            Return Me.keyField
        End Get
        Set(ByVal value As String)
            Me.keyField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Server() As String
        Get
            Return Me.serverField
        End Get
        Set(ByVal value As String)
            Me.serverField = value
        End Set
    End Property

    '''<remarks/>
    Public Property UserName() As String
        Get
            Return Me.userNameField
        End Get
        Set(ByVal value As String)
            Me.userNameField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Password() As String
        Get
            Return Me.passwordField
        End Get
        Set(ByVal value As String)
            Me.passwordField = value
        End Set
    End Property

    '''<remarks/>
    Public Property DataBaseName() As String
        Get
            Return Me.dataBaseNameField
        End Get
        Set(ByVal value As String)
            Me.dataBaseNameField = value
        End Set
    End Property

    Public Property TableName() As String
        Get
            Return Me.TableNameField
        End Get
        Set(ByVal value As String)
            Me.TableNameField = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing in this document reads the three custom fields; they go to the file as plain text.
    ''' </summary>
    Public Property CustomField1() As String
        Get
            Return Me.customField1Field
        End Get
        Set(ByVal value As String)
            Me.customField1Field = value
        End Set
    End Property

    Public Property CustomField2() As String
        Get
            Return Me.customField2Field
        End Get
        Set(ByVal value As String)
            Me.customField2Field = value
        End Set
    End Property

    Public Property CustomField3() As String
        Get
            Return Me.customField3Field
        End Get
        Set(ByVal value As String)
            Me.customField3Field = value
        End Set
    End Property

End Class


#End Region

End Namespace
