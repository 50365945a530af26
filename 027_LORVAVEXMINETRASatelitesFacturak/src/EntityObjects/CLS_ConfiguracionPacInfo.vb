' Holds one record of PAC connection settings and issuer data as plain properties, with FieldName
' supplying the column name that goes with each property. Each property reads and writes its
' backing field directly with no checks, so whatever a caller stores, including Nothing, is
' returned unchanged. The string settings start as String.Empty, except the last-consult value,
' which starts as Nothing.
Namespace EntityObjects

    Public Class CLS_ConfiguracionPacInfo

        ''' <summary>
        ''' The column names do not always match the property names: ID maps to NUM_DOC and
        ''' LastConsultPen maps to UltimaConsulta. Look up the constant here rather than deriving a
        ''' column name from the property name.
        ''' </summary>
        Public Class FieldName

            Public Const Id As String = "NUM_DOC"
            Public Const Usuario As String = "UsuarioPAC"
            Public Const Password As String = "PasswordPAC"
            Public Const EmisorRfc As String = "EmisorRfc"
            Public Const EmisorNombre As String = "EmisorNombre"
            Public Const EmisorEmail As String = "EmisorEmail"
            Public Const IsRegistered As String = "IsRegistered"
            Public Const LastConsultPen As String = "UltimaConsulta"

        End Class

#Region "Variables"

        ''' <summary>
        ''' Stays 0 until a record is loaded or assigned, and it pairs with the NUM_DOC column.
        ''' </summary>
        Private m_Id As Integer = 0
        Private m_Usuario As String = String.Empty
        Private m_Password As String = String.Empty
        Private m_EmisorRfc As String = String.Empty
        Private m_EmisorNombre As String = String.Empty
        Private m_EmisorEmail As String = String.Empty
        Private m_IsRegistered As Boolean = False
        ''' <summary>
        ''' Unlike the other strings, this one starts as Nothing. Code that reads LastConsultPen
        ''' before it has been set gets Nothing rather than an empty string and must test for that
        ''' before calling string methods on it.
        ''' </summary>
        Private m_LastConsultPen As String = Nothing

#End Region

        Public Property ID As Integer
            Get
                Return m_Id
            End Get
            Set(value As Integer)
                m_Id = value
            End Set
        End Property

        Public Property Usuario As String
            Get
                Return m_Usuario
            End Get
            Set(value As String)
                m_Usuario = value
            End Set
        End Property

        Public Property Password As String
            Get
                Return m_Password
            End Get
            Set(value As String)
                m_Password = value
            End Set
        End Property

        Public Property EmisorRfc As String
            Get
                Return m_EmisorRfc
            End Get
            Set(value As String)
                m_EmisorRfc = value
            End Set
        End Property

        Public Property EmisorNombre As String
            Get
                Return m_EmisorNombre
            End Get
            Set(value As String)
                m_EmisorNombre = value
            End Set
        End Property

        Public Property EmisorEmail As String
            Get
                Return m_EmisorEmail
            End Get
            Set(value As String)
                m_EmisorEmail = value
            End Set
        End Property

        Public Property IsRegistered As Boolean
            Get
                Return m_IsRegistered
            End Get
            Set(value As Boolean)
                ' The setter stores any Boolean unchanged, so a fresh instance reports False until
                ' a caller sets it.
                m_IsRegistered = value
            End Set
        End Property

        ''' <summary>
        ''' Usada para guardar la ultima consulta hecha en el Pac. Se utiliza en el Proceso de Timbrado.
        ''' </summary>
        Public Property LastConsultPen As String
            Get
                Return m_LastConsultPen
            End Get
            Set(value As String)
                m_LastConsultPen = value
            End Set
        End Property

    End Class

End Namespace
