' Holds one certificate's details and key material as plain get/set properties, with no validation
' or file access of its own. Only ResultKeyFile and PrivateKeyLength get non-default starting
' values when an instance is built. The nested FieldName class pairs most properties with a string
' name.
Imports System.Windows.Forms

'' <Summary>
'' Descripción del Certificado.
'' </Summary>
Public Class CLS_CertificadoInfo


    Dim _ID As Int32 = 0
    Dim _SerialNumber As String = String.Empty
    ''' <summary>
    ''' The time-only literal gives midnight on the first day of year 1, the same value as
    ''' DateTime.MinValue, so comparing with that value shows whether ValidFrom or ValidTo was ever
    ''' set.
    ''' </summary>
    Dim _ValidFrom As DateTime = #12:00:00 AM#
    Dim _ValidTo As DateTime = #12:00:00 AM#
    Dim _Active As Boolean = True
    Dim _Data As String = String.Empty
    Dim _KeyFile As String = String.Empty
    Dim _CetificateFile As String = String.Empty
    Dim _Password As String = String.Empty
    ''' <summary>
    ''' Built once per instance at creation by joining the running executable's folder with a fixed
    ''' relative path; for a startup folder X the default is X\Resources\ConfigKey.pfx. Setting
    ''' ResultKeyFile replaces the whole path.
    ''' </summary>
    Dim _ResultKeyFile As String = String.Format("{0}\Resources\ConfigKey.pfx", Application.StartupPath)
    ''' <summary>
    ''' Starts as Nothing rather than an empty array, as do the two byte fields below that have no
    ''' initializer, so reading PfxFile, KeyFileBytes or CetificateFileBytes before they are set
    ''' returns a null reference.
    ''' </summary>
    Dim _PfxFile As Byte() = Nothing
    Dim _PfxPassword As String = String.Empty
    Dim _KeyFileBytes As Byte()
    Dim _CetificateFileBytes As Byte()
    ''' <summary>
    ''' Holds zero from the field default until the constructor raises it to 1024.
    ''' </summary>
    Dim _PrivateKeyLength As Integer

    ''' <summary>
    ''' Field initializers, including the ResultKeyFile path, run before this body. Assigning
    ''' through the property acts the same as assigning the field, because the setter only stores
    ''' the value.
    ''' </summary>
    Sub New()
        PrivateKeyLength = 1024
    End Sub

    Public Property Id() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal Value As Integer)
            _ID = Value
        End Set
    End Property

    Public Property SerialNumber() As String
        Get
            Return _SerialNumber
        End Get
        Set(ByVal Value As String)
            _SerialNumber = Value
        End Set
    End Property

    Public Property ValidFrom() As DateTime
        Get
            Return _ValidFrom
        End Get
        Set(ByVal Value As DateTime)
            _ValidFrom = Value
        End Set
    End Property

    Public Property ValidTo() As DateTime
        Get
            Return _ValidTo
        End Get
        Set(ByVal Value As DateTime)
            _ValidTo = Value
        End Set
    End Property

    Public Property Active() As Boolean
        Get
            Return _Active
        End Get
        Set(ByVal Value As Boolean)
            _Active = Value
        End Set
    End Property

    Public Property Data() As String
        Get
            Return _Data
        End Get
        Set(ByVal Value As String)
            _Data = Value
        End Set
    End Property

    Public Property KeyFile() As String
        Get
            Return _KeyFile
        End Get
        Set(ByVal Value As String)
            _KeyFile = Value
        End Set
    End Property

    Public Property CetificateFile() As String
        Get
            Return _CetificateFile
        End Get
        Set(ByVal Value As String)
            _CetificateFile = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return _Password
        End Get
        Set(ByVal Value As String)
            _Password = Value
        End Set
    End Property

    Public Property ResultKeyFile() As String
        Get
            Return _ResultKeyFile
        End Get
        Set(ByVal Value As String)
            _ResultKeyFile = Value
        End Set
    End Property

    Public Property PfxFile() As Byte()
        Get
            Return _PfxFile
        End Get
        Set(ByVal Value As Byte())
            _PfxFile = Value
        End Set
    End Property

    Public Property PfxPassword() As String
        Get
            Return _PfxPassword
        End Get
        Set(ByVal Value As String)
            _PfxPassword = Value
        End Set
    End Property

    Public Property KeyFileBytes() As Byte()
        Get
            Return _KeyFileBytes
        End Get
        Set(ByVal Value As Byte())
            _KeyFileBytes = Value
        End Set
    End Property

    Public Property CetificateFileBytes() As Byte()
        Get
            Return _CetificateFileBytes
        End Get
        Set(ByVal Value As Byte())
            _CetificateFileBytes = Value
        End Set
    End Property


    Public Property PrivateKeyLength() As Integer
        Get
            Return _PrivateKeyLength
        End Get
        Set(ByVal Value As Integer)
            _PrivateKeyLength = Value
        End Set
    End Property

    ''' <summary>
    ''' Supplies string names for 13 of the 15 properties; KeyFile and CetificateFile have no entry
    ''' here.
    ''' </summary>
    Public Class FieldName

        ''' <summary>
        ''' Id is named "num_doc" rather than its own name, and ResultKeyFile below is named
        ''' "KeyConfigFile", so code that maps through these constants must not assume the text
        ''' matches the property name.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const SerialNumber As String = "SerialNumber"
        Public Const ValidFrom As String = "ValidFrom"
        Public Const ValidTo As String = "ValidTo"
        Public Const Active As String = "Active"
        Public Const Data As String = "Data"
        Public Const ResultKeyFile As String = "KeyConfigFile"
        Public Const PfxFile As String = "PfxFile"
        Public Const PfxPassword As String = "PfxPassword"
        Public Const Password As String = "Password"
        Public Const KeyFileBytes As String = "KeyFileBytes"
        Public Const CetificateFileBytes As String = "CetificateFileBytes"
        Public Const PrivateKeyLength As String = "PrivateKeyLength"

    End Class

End Class
