' Provides two holders for a user name and password inside an otherwise empty class. Each holder
' fills its pair in its constructor and then acts as two settable properties that callers read or
' overwrite. The two holders share no state, and neither depends on the other.
Namespace Common.BusinessLayer
<System.Reflection.Obfuscation(Feature:="apply to member * when method or constructor: virtualization", Exclude:=False)>
Friend Class Authorization

    ''' <summary>
    ''' Does nothing, since the outer class keeps no state of its own.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The constructor fills in fixed credentials; the setters can replace them afterwards.
    ''' </summary>
    Public Class StatisticalServiceCredentials
        Private _Username As String
        Private _Password As String

        Public Sub New()
            Username = "statisticalservice@mail.example"
            Password = "<password>"
        End Sub

        Public Property Username As String
            Get
                Return _Username
            End Get
            Set(value As String)
                _Username = value
            End Set
        End Property

        Public Property Password As String
            Get
                Return _Password
            End Get
            Set(value As String)
                _Password = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Unlike StatisticalServiceCredentials, both values are stored as returned by CLS_AES.Encrypt,
    ''' so readers receive that output, not the plain strings.
    ''' </summary>
    Public Class MinetraCorpServiceCredential
        Private _Username As String
        Private _Password As String

        Public Sub New()
            ' Encrypt is called once for each value every time an instance is built. A value
            ' assigned later through a setter is stored exactly as given, without encryption.
            Username = LORVAVEX.EVRERA.Components.CLS_AES.Encrypt("<username>")
            Password = LORVAVEX.EVRERA.Components.CLS_AES.Encrypt("<password>")
        End Sub

        Public Property Username As String
            Get
                Return _Username
            End Get
            Set(value As String)
                _Username = value
            End Set
        End Property

        Public Property Password As String
            Get
                Return _Password
            End Get
            Set(value As String)
                _Password = value
            End Set
        End Property
    End Class

End Class
End Namespace
